' Builds this rule's property-sheet pages, declares its exported data, names its feature, and
' measures a cleat's web-bolt offset in the system coordinate system. GetUserPages sets the dialog
' title and first-page bitmap, adds a cantilever or restraint page plus a diagonals page, then
' calls the base implementation.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib
Imports DSCPROFILESACCESSCOMLib

Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

#Region " IRule interface "

    Public Overrides Sub GetUserPages(ByVal pagesRet As AstSTEELAUTOMATIONLib.RulePageArray,
                          ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            Me.ApplicationPrompt = 83945

            Dialogs.MainTitle = Me.ApplicationPrompt
            Dialogs.FirstPageBitmap = 21025

            ' Exactly one of the two system pages is added, chosen by IsCantilever.
            If IsCantilever Then
                Dialogs.Add(New TalvedexCantileverSystemPage, 83910)
            Else
                Dialogs.Add(New TalvedexRestraintSystemPage, 83815)
            End If

            Dialogs.Add(New TalvedexRoofDiagonalsPage, 83936)

            MyBase.GetUserPages(pagesRet, pPropSheetData)
        Catch ex As System.Exception
            ' Errors are shown to the user and not rethrown, so the caller never sees them.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try

    End Sub

    Public Overrides Sub GetExportData(ByVal pExportFiler As AstSTEELAUTOMATIONLib.IRuleExportFiler)
        ' Base exports come first; this class then adds its own enum and boolean entries.
        MyBase.GetExportData(pExportFiler)
        pExportFiler.ExportData("UK_CMB_AntiSagStrutSysType_3", AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportDataType_enum)
        pExportFiler.ExportData("UK_CMB_SagBarType_2", AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportDataType_enum)
        pExportFiler.ExportData("UK2_DFT_TalvedexCRAccessories", AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportDataType_enum)
        pExportFiler.ExportData("UK2_TPT_TalvedexRoofAntiSag", AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportDataType_enum)
        pExportFiler.ExportData(83581, AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportDataType_boolean)
        pExportFiler.ExportData(83582, AstSTEELAUTOMATIONLib.eRuleExportDataType.eRuleExportDataType_boolean)
        pExportFiler.ExportData(83945, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
        pExportFiler.ExportData(83946, CType(1, AstSTEELAUTOMATIONLib.eRuleExportDataType))
    End Sub
#End Region

    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSColdRolledJoints"
        ' Always reports success.
        GetFeatureName = True
    End Function

    Private Function GetCleatDistToSysCS(ByVal cleat As AstSTEELAUTOMATIONLib.StraightBeam) As Double
        Dim cWebBolt As AstSTEELAUTOMATIONLib.Bolt = GetCleatWebBolt(cleat)
        ' A cleat without a web bolt stops the whole rule, since CancelRuleException is not caught
        ' here.
        If cWebBolt Is Nothing Then
            MsgBox(DatabaseUtilities.GetGUIString(83600), MsgBoxStyle.Exclamation, ApplicationTitle)
            Throw New ASBaseLibrary.CancelRuleException
        End If
        Dim mpt As DSCGEOMCOMLib.Point3d = cWebBolt.cs.Origin
        ' The inverse matrix maps world coordinates into the system CS; with axes aligned and the
        ' system origin at world x = 1000, a bolt at x = 1250 gives 250.
        mpt.TransformBy(SystemCS.Matrix3d.Inverse)
        GetCleatDistToSysCS = mpt.x
    End Function

End Class
