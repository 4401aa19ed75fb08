' Builds a joint that fixes vertical rails at a column. It first registers three property pages.
' On each run it creates bolt and weld roles, looks up the rail profile and the strut standard in
' the rules database, and, for cleat fixing, finds the existing rail cleat bolts. It then creates
' one strut per iteration of the rail loop, plus one more at the eaves when that is flagged.
' CreateObjects sizes the bolt array from the rail side chosen by handing before the helper fills
' it. On the first run only, it adds the found bolts to the joint inputs.
#Region "References"
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib

Imports VB = Microsoft.VisualBasic
#End Region

Partial Public Class TalvedexVRatColumn : Inherits VCRAtColumnBase1

#Region "Overrides Methods.."
    ''' <summary>
    ''' Sets the title and first-page bitmap ids, adds three pages with their caption ids, then
    ''' hands over to the base class. Errors here are shown in a message box and not rethrown.
    ''' </summary>
    Public Overrides Sub GetUserPages(pagesRet As AstSTEELAUTOMATIONLib.RulePageArray, ByVal pPropSheetData As AstSTEELAUTOMATIONLib.PropertySheetData)
        Try
            ApplicationPrompt = 83976
            Me.Dialogs.MainTitle = ApplicationPrompt
            Me.Dialogs.FirstPageBitmap = 21054

            '   Create property pages
            Me.Dialogs.Add(New TalvedexVRatColumnVerticalRailsPage, 83961)
            Me.Dialogs.Add(New TalvedexVRatColumnFixingMethodPage, 83971)
            Me.Dialogs.Add(New TalvedexVRatColumnFixingparametersPage, 83972)

            MyBase.GetUserPages(pagesRet, pPropSheetData)

        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    Public Overrides Sub CreateObjects()
        Try
            MyBase.CreateObjects()

            Dim lResultColl As AstObjectsArr
            If VRatColumnChangeHanding = True Then
                ' ReDim(n) gives slots 0..n, so 4 rails give 5 slots. The cleat loop fills at most
                ' slots 0..3, and the spare slot stays Nothing.
                ReDim m_StrutFixingBolts(m_RightSideRails.Count)
            Else
                ReDim m_StrutFixingBolts(m_LeftSideRails.Count)
            End If
            CreateAllRoles()
            TalvedexVRCCreateObjects()

            lResultColl = ThisJoint.InputObjects

            With Status
                ' Found bolts join the joint inputs only on the first run.
                If .IsFirstRun = True Then

                    If Not (m_StrutFixingBolts Is Nothing) Then
                        Dim lrloop As Integer
                        For lrloop = m_StrutFixingBolts.GetLowerBound(0) To m_StrutFixingBolts.GetUpperBound(0)
                            ' Skips slots left at Nothing, which includes the spare slot and every
                            ' slot after the fin plate fallback has cleared the array.
                            If Not (m_StrutFixingBolts(lrloop) Is Nothing) Then
                                lResultColl.Add(m_StrutFixingBolts(lrloop))
                            End If
                        Next

                        ThisJoint.InputObjects = lResultColl
                    End If

                End If

            End With
            ' Records the created objects, saves the rule data and refreshes any open pages.
            ThisJoint.CreatedObjects = m_ResultObjects

            ThisJoint.SaveData(Me)
            Me.Dialogs.UpdateDisplays()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            ' After the message is shown, the rule run is cancelled instead of continuing with
            ' partial results.
            Throw New CancelRuleException
        End Try
    End Sub

    Private Sub CreateAllRoles()
        m_BoltsRole = ConstructionHelpers.ConstructRole(BoltsModelRoleName & "#1", 406, False)
        RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)

        ' Weld role for the struts, with several weld attributes switched on.
        m_WeldsRole = ConstructionHelpers.ConstructRole("Weld#9", 801, False)
        m_WeldsRole.Attribute(243) = 1
        m_WeldsRole.Attribute(249) = 1
        m_WeldsRole.Attribute(248) = 1
        m_WeldsRole.Attribute(249) = 1
    End Sub

    Private Sub TalvedexVRCCreateObjects()
        Dim CHS_Profile_Size As Integer
        Dim lRails As Integer
        Dim lRailsColl As AstObjectsArr
        Dim lApplication As String, lSearchResult As Object, lbeamkey As String, lOffset As Double
        Dim lOffsetValue As String

        ' Treats the rail as a C-section when the first 10 characters of its standard key match
        ' this prefix.
        If Left(m_RailData.StandardKEY, 10) = "Talvedex_C" Then
            Me.IsCSection = True
        Else
            Me.IsCSection = False
        End If

        'Retreive the profile details
        Dim objOdbcTablesupt_cr_accessories As OdbcTableClass = New OdbcTableClass
        objOdbcTablesupt_cr_accessories.SetCurrent("AstorRules.UK_SPT_CR_Accessories")
        Dim lSectionType As String
        Dim lSectionClass As String = ""

        ' The search always uses the profile of the first left rail, even when handing selects the
        ' right rails.
        With CType(m_LeftSideRails.Item(0), StraightBeam)
            With CType(.getProfType, AstSTEELAUTOMATIONLib.IProfType)
                .getSectionClass(New String(""), New String(""), lSectionClass)
            End With

            lSectionType = .getProfType().getSectionName

            objOdbcTablesupt_cr_accessories.AddSearchCriteria(1, lSectionClass)
            objOdbcTablesupt_cr_accessories.AddSearchCriteria(2, lSectionType)
            objOdbcTablesupt_cr_accessories.AddSearchCriteria(3, m_ManufacturerName) 'manufacturer name
            objOdbcTablesupt_cr_accessories.AddSearchCriteria(10, 1)

            ' A negative search result means no accessory row matches the section class, name,
            ' manufacturer and flag, so the rule is cancelled with the section name in the
            ' message.
            If objOdbcTablesupt_cr_accessories.Search < 0 Then
                Throw New CancelRuleException(String.Format(GeneralHelpers.DatabaseUtilities.GetGUIString(83550), lSectionType))
            Else
                CHS_Profile_Size = objOdbcTablesupt_cr_accessories.GetAt(14)
            End If

        End With

        'get number of rails
        If Me.VRatColumnChangeHanding = True Then
            lRails = Me.NumberOfRightRails
            lRailsColl = m_RightSideRails
        Else
            lRails = Me.NumberOfLeftRails
            lRailsColl = m_LeftSideRails
        End If


        ' Cleat fixing needs an existing bolt near every rail. If rail 1 of 3 has none, the method
        ' falls back to FinPlate, the array is cleared and the loop stops.
        If Me.VRatColumnFixingMethod = "RailCleat" OrElse Me.VRatColumnFixingMethod = "RailCleat3" Then
            For m_RailCount = 0 To lRails - 1
                m_StrutFixingBolts(m_RailCount) = GetNearestBolt(
                                                    CType(lRailsColl.Item(m_RailCount), StraightBeam),
                                                                                   35,
                                                                                   Nothing, False, Nothing, Nothing)
                If (m_StrutFixingBolts(m_RailCount) Is Nothing) Then
                    MsgBox("Existing Rail Cleat bolts are not found or not in STANDARD position. Macro is forced to create Fin Plate fixing method.", MsgBoxStyle.Information, ApplicationTitle)
                    Me.VRatColumnFixingMethod = "FinPlate"
                    ' The fin plates use none of the bolts found on the earlier rails, so none becomes an input.
                    Array.Clear(m_StrutFixingBolts, 0, m_StrutFixingBolts.Length)
                    Exit For
                End If
            Next
        End If

        Dim objOdbcTablerc_stds As OdbcTableClass = New OdbcTableClass
        objOdbcTablerc_stds.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")
        ' The face choice selects the application code used as the second search key in the
        ' standards table.
        If VRatColumnFixingFace = "Narrow" Then
            lApplication = "vrc_HCS"
        Else
            lApplication = "vrc_PJR"
        End If
        objOdbcTablerc_stds.AddSearchCriteria(1, CType(m_RailData.StandardKEY, Object))
        objOdbcTablerc_stds.AddSearchCriteria(2, lApplication)
        lSearchResult = objOdbcTablerc_stds.Search

        ' A search result of -1 means no standards row matches the rail key and application.
        If (IsNumeric(lSearchResult) AndAlso lSearchResult.ToString = "-1") Then
            Throw New CancelRuleException("Support database not found for the selected cold rolled members")
        End If

        ' Column 5 gives the strut key that GetStrutData uses to fill m_StrutData.
        lbeamkey = objOdbcTablerc_stds.GetAt(5)
        lOffsetValue = objOdbcTablerc_stds.GetAt(9)

        m_StrutData = New ColdRolledStrut
        ASBaseLibrary.RoofAntiSagBase1.GetStrutData(lbeamkey, m_StrutData)
        Me.EnableRailEndGap = False
        ' Cleat struts keep this zero offset, while the fin plate and column cleat branches use
        ' VRatColumnOffset.
        lOffset = 0


        ' m_RailCount is a field, so each create call can see its value. With 4 rails the loop
        ' runs for 0, 1 and 2, which is one strut per adjacent rail pair, and it exits with
        ' m_RailCount at 3.
        For m_RailCount = 0 To lRails - 2
            If Me.VRatColumnFixingMethod = "FinPlate" Then
                lOffset = Me.VRatColumnOffset
                CreateFinPlateStrut(lOffset, m_StrutData, False)
            ElseIf Me.VRatColumnFixingMethod = "RailCleat" OrElse Me.VRatColumnFixingMethod = "RailCleat3" Then
                CreateRailCleatStrut(lOffset, m_StrutData, False)
            Else
                lOffset = Me.VRatColumnOffset
                CreateColumnCleatStrut(lOffset, m_StrutData, False)
            End If

        Next

        ' The eaves strut uses the same method choice but passes True. It runs after the loop has
        ' left m_RailCount at lRails - 1.
        If (IsEavesBeam = True) Then
            If Me.VRatColumnFixingMethod = "FinPlate" Then
                lOffset = Me.VRatColumnOffset
                CreateFinPlateStrut(lOffset, m_StrutData, True)
            ElseIf Me.VRatColumnFixingMethod = "RailCleat" OrElse Me.VRatColumnFixingMethod = "RailCleat3" Then
                CreateRailCleatStrut(lOffset, m_StrutData, True)
            Else
                lOffset = Me.VRatColumnOffset
                CreateColumnCleatStrut(lOffset, m_StrutData, True)
            End If

        End If

    End Sub

#End Region

End Class
