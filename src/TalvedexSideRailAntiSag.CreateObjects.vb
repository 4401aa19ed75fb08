' Builds the anti-sag members for a run of side rails. It derives the diagonal-brace rail levels,
' splits the bay into strut rows, and reads strut, eaves-brace and diagonal-brace data from the
' rules database. It then places braces and struts gap by gap. TalvedexCreateObjects drives the
' whole process and sets the shared fields m_RailCount and m_RowCount before each creation call,
' so CreateTalvedexSideDiagonalBrace and the strut creators take the current gap and row from
' those fields rather than from arguments. All braces are attempted before any strut is placed,
' and the brace level list is rewritten at the end from per-gap flags.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports DSCPROFILESACCESSCOMLib

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Create Objects
    ''' </summary>
    Private Sub TalvedexCreateObjects()
        Dim StrutName As String, AltStrutName As String
        TalvedexCreateAllRoles()
        Dim DistFromReferenceFaceToSettingOut As Double
        Dim NumberOfRows As Integer
        Dim DistEachDiagonalBraceToAnother As Integer
        Dim LoopCounter As Integer
        Dim DiagonalBraceRailLevelsNew As String
        Dim CentrePtOfBeamBtmFlangeStartPt As Point3d
        Dim CentrePtOfBeamTopFlangeStartPt As Point3d
        Dim BeamBtmFlangeHt As Double
        Dim BeamTopFlangeHt As Double

        ' The bottom reference is the start cross-section centre of the first side rail. The top
        ' reference is the eaves beam when an eaves hanger strut is used, otherwise the last side
        ' rail.
        CentrePtOfBeamBtmFlangeStartPt = GeometryHelpers.CrossSectionCentre(SideRails(0), eBeamEnd.eBeamEndStart)

        BeamBtmFlangeHt = SideRails(0).getProfType().getGeometricalData(eProfCommonData.eDataCode_bflange)
        If IsEavesBeam AndAlso EavesHangerStrut Then
            CentrePtOfBeamTopFlangeStartPt = GeometryHelpers.CrossSectionCentre(EavesBeam, eBeamEnd.eBeamEndStart)
            BeamTopFlangeHt = EavesBeam.getProfType().getGeometricalData(eProfCommonData.eDataCode_tflange)
        Else
            CentrePtOfBeamTopFlangeStartPt = GeometryHelpers.CrossSectionCentre(SideRails(NumberOfRails - 1), eBeamEnd.eBeamEndStart)
            BeamTopFlangeHt = SideRails(NumberOfRails - 1).getProfType().getGeometricalData(eProfCommonData.eDataCode_bflange)
        End If

        'Calculating Reference Point
        CentrePtOfBeamBtmFlangeStartPt.TransformBy(SystemCS.Matrix3d.Inverse)
        CentrePtOfBeamTopFlangeStartPt.TransformBy(SystemCS.Matrix3d.Inverse)

        ' Both centres were moved into the system frame by the inverse matrix, so their y values
        ' subtract directly. The half flange values then extend the span; for example, centres
        ' 8000 apart with values 60 and 60 give 8060.
        DistFromReferenceFaceToSettingOut = CentrePtOfBeamTopFlangeStartPt.y - CentrePtOfBeamBtmFlangeStartPt.y + (BeamBtmFlangeHt / 2.0) + (BeamTopFlangeHt / 2.0)
        Dim Max As Double, DiagonalBraceRailLevels As String
        Dim DiagonalBraceGrouptotal As Integer
        Dim DiagonalBraceRailLevelArray() As String
        ' Levels are derived only under the design rule. Otherwise the DiagonalBraceRailLevels
        ' value already held is used unchanged further down.
        If DiagonalBraceUseDesingRule Then
            Max = 10000
            Dim GroupTopFlangeBrace As Boolean = False
            Dim GroupBottomFlangeBrace As Boolean = False
            DiagonalBraceRailLevels = ""
            ' Without an eaves hanger strut, the first rail gap is always listed as a brace level.
            If (IsEavesBeam AndAlso EavesHangerStrut) = False Then
                DiagonalBraceRailLevels = "1,"
                GroupBottomFlangeBrace = True
            End If
            ' Spans up to Max keep just the optional level 1. Longer spans get one group of levels
            ' per Max, spread evenly over the rail gaps.
            If DistFromReferenceFaceToSettingOut > Max Then
                Dim DiagonalBraceGroupValue As Double
                DiagonalBraceGroupValue = DistFromReferenceFaceToSettingOut / Max
                ' CInt rounds to nearest with ties to even, so 25000 / 10000 = 2.5 gives 2 groups
                ' while 26000 gives 3.
                DiagonalBraceGrouptotal = CInt(DistFromReferenceFaceToSettingOut / Max)
                If (DiagonalBraceGroupValue + 0.5) < DiagonalBraceGrouptotal Then
                    DiagonalBraceGrouptotal -= 1
                End If
                If DiagonalBraceGrouptotal > 0 Then
                    ' Spacing, in rail gaps, between groups. For example, 9 rails and 2 groups
                    ' give CInt(8 / 2) = 4, so the raw levels are 4 and 8.
                    DistEachDiagonalBraceToAnother = CInt((NumberOfRails - 1) / DiagonalBraceGrouptotal)
                End If


                DiagonalBraceRailLevelsNew = ""
                For LoopCounter = 1 To DiagonalBraceGrouptotal
                    DiagonalBraceRailLevelsNew &= (DistEachDiagonalBraceToAnother * LoopCounter).ToString & ","
                Next

                ' The trailing comma is dropped so Split yields no empty last entry.
                If DiagonalBraceRailLevelsNew.EndsWith(",") = True Then
                    DiagonalBraceRailLevelsNew = DiagonalBraceRailLevelsNew.Substring(0, DiagonalBraceRailLevelsNew.Length - 1)
                End If
                If Not (DiagonalBraceRailLevelsNew Is Nothing OrElse DiagonalBraceRailLevelsNew = "") Then
                    DiagonalBraceRailLevelArray = DiagonalBraceRailLevelsNew.Split(",")
                End If
                ' The defaults apply when no levels were computed; otherwise the first and last
                ' computed levels are used.
                Dim FirstGroupRailLevel As Integer = 0
                Dim LastGroupRailLevel As Integer = NumberOfRails - 1
                Dim ShiftedLevel As Integer
                If Not DiagonalBraceRailLevelArray Is Nothing AndAlso DiagonalBraceRailLevelArray.Length > 0 Then
                    FirstGroupRailLevel = CType(DiagonalBraceRailLevelArray(0), Integer)
                    LastGroupRailLevel = CType(DiagonalBraceRailLevelArray(DiagonalBraceRailLevelArray.GetUpperBound(0)), Integer)
                End If

                ' The gaps left after the last level and before the first level (one fewer when
                ' level 1 is already taken) are balanced by shifting every level by half their
                ' difference. With 9 rails, levels 4 and 8, and level 1 present: 9 - 1 - 8 = 0 and
                ' 4 - 2 = 2, so the shift is 1 and the list becomes "1,3,7,".
                Dim BottomDepthBrace As Integer
                If GroupTopFlangeBrace Then
                    BottomDepthBrace = NumberOfRails - 2 - LastGroupRailLevel
                Else : BottomDepthBrace = NumberOfRails - 1 - LastGroupRailLevel
                End If
                Dim TopFlangeBrace, DistBtwTopAndBottom As Integer
                If GroupBottomFlangeBrace Then
                    TopFlangeBrace = FirstGroupRailLevel - 2
                Else : TopFlangeBrace = FirstGroupRailLevel - 1
                End If

                ' The clamp keeps the leading gap count from going negative before the shift is
                ' computed.
                If TopFlangeBrace < 0 Then
                    TopFlangeBrace = 0
                End If
                DistBtwTopAndBottom = CInt((TopFlangeBrace - BottomDepthBrace) / 2.0)

                DiagonalBraceRailLevelsNew = ""
                If Not DiagonalBraceRailLevelArray Is Nothing Then
                    For LoopCounter = DiagonalBraceRailLevelArray.GetLowerBound(0) To DiagonalBraceRailLevelArray.GetUpperBound(0)
                        ' The string element is converted to a number implicitly before the
                        ' subtraction.
                        ShiftedLevel = CInt(DiagonalBraceRailLevelArray(LoopCounter) - DistBtwTopAndBottom)
                        DiagonalBraceRailLevelsNew &= (ShiftedLevel).ToString & ","
                    Next
                End If
                DiagonalBraceRailLevels &= DiagonalBraceRailLevelsNew
            End If
            Me.DiagonalBraceRailLevels = DiagonalBraceRailLevels

        End If

        ' Standard systems split the bay into equal gaps: two up to 6100, three up to 11000 and
        ' four up to 15000. Longer bays fall back to halves and show a message. For example,
        ' BaySpan 9000 gives three gaps of 3000.
        If SideRailSystemType = "Standard" Then
            If BaySpan <= 6100 Then
                SettingOut1 = BaySpan / 2
                SettingOut2 = BaySpan / 2
                SettingOut3 = 0
                SettingOut4 = 0
            ElseIf BaySpan <= 11000 Then
                SettingOut1 = BaySpan / 3
                SettingOut2 = BaySpan / 3
                SettingOut3 = BaySpan / 3
                SettingOut4 = 0
            ElseIf BaySpan <= 15000 Then
                SettingOut1 = BaySpan / 4
                SettingOut2 = BaySpan / 4
                SettingOut3 = BaySpan / 4
                SettingOut4 = BaySpan / 4
            Else
                SettingOut1 = BaySpan / 2
                SettingOut2 = BaySpan / 2
                SettingOut3 = 0
                SettingOut4 = 0
                MsgBox(DatabaseUtilities.GetGUIString(83569), vbInformation, ApplicationTitle)
            End If
        End If

        Dim SettingOuts(3) As Double
        SettingOuts(0) = SettingOut1
        SettingOuts(1) = SettingOut2
        SettingOuts(2) = SettingOut3
        SettingOuts(3) = SettingOut4

        ' Rows are the strut lines between gaps, so the row count is the number of positive gaps
        ' minus one. Zero gaps are skipped and the rest are packed into m_SettingOut. Halves give
        ' one row, thirds two and quarters three.
        NumberOfRows = -1
        Dim SettingOutIndex As Integer = 0
        For LoopCounter = 0 To 3
            If SettingOuts(LoopCounter) > 0 Then
                Me.m_SettingOut(SettingOutIndex) = SettingOuts(LoopCounter)
                SettingOutIndex += 1
                NumberOfRows += 1
            End If
        Next
        Me.m_NumberOfRows = NumberOfRows


        ' The C-section flag depends only on the first 10 characters of the standard key.
        If Left(RailData.StandardKEY, 10) = "Talvedex_C" Then
            IsCSection = True
        Else
            IsCSection = False
        End If
        Dim tmOdbc As New OdbcTable
        Dim TopStrutName As String
        Dim BtmStrutName As String
        tmOdbc.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Stds")

        ' The strut names follow the restraint type. For "Alternate", SwapFirstType decides which
        ' name goes to the top strut. A fixing face outside the three listed values leaves both
        ' names unset.
        If SideRailRestraintType = "Verticalrail" Then
            If VerticalRailFixingFace = "Narrow" Then
                TopStrutName = "side_HCS"
                BtmStrutName = "side_HCS"
            ElseIf VerticalRailFixingFace = "Wide" Then
                TopStrutName = "side_PJR"
                BtmStrutName = "side_PJR"
            ElseIf VerticalRailFixingFace = "Alternate" Then
                If SwapFirstType Then
                    TopStrutName = "side_HCS"
                    BtmStrutName = "side_PJR"
                Else
                    TopStrutName = "side_PJR"
                    BtmStrutName = "side_HCS"
                End If
            End If
        Else
            TopStrutName = "Side_" & SideRailRestraintType
            BtmStrutName = TopStrutName
        End If

        ' Looks up the accessory row by standard key and strut name. A numeric -1 result cancels
        ' the rule. Column 5 gives the strut name passed to GetStrutData, and column 9 gives the
        ' type code that later selects the creator.
        tmOdbc.AddSearchCriteria(1, RailData.StandardKEY)
        tmOdbc.AddSearchCriteria(2, TopStrutName)

        Dim Temp As Object
        Temp = tmOdbc.Search()
        If IsNumeric(Temp) Then
            If Temp.ToString = "-1" Then
                Throw New CancelRuleException("Support database not found for the selected cold rolled members")
            End If
        End If
        StrutName = tmOdbc.GetAt(5)
        Dim TopStrutTypename As String = tmOdbc.GetAt(9)

        m_StrutData = New ColdRolledStrut()
        RoofAntiSagBase1.GetStrutData(StrutName, m_StrutData)

        'Next Strut Tmp
        tmOdbc.AddSearchCriteria(1, RailData.StandardKEY)
        ' A second lookup serves the strut name used on row index 1.
        tmOdbc.AddSearchCriteria(2, BtmStrutName)

        Temp = tmOdbc.Search()
        If IsNumeric(Temp) Then
            If Temp.ToString = "-1" Then
                Throw New CancelRuleException("Support database not found for the selected cold rolled members")
            End If
        End If
        Dim BtmStrutTypename As String
        AltStrutName = tmOdbc.GetAt(5)
        BtmStrutTypename = tmOdbc.GetAt(9)

        m_AltStrutData = New ColdRolledStrut()
        RoofAntiSagBase1.GetStrutData(AltStrutName, m_AltStrutData)

        ' The eaves brace data variant depends on whether the top strut type is SRS or RCR.
        If IsEavesBeam Then
            If TopStrutTypename = "SRS" OrElse TopStrutTypename = "RCR" Then
                RoofAntiSagBase1.GetEavesBraceData(EavesBraceData, "Standard")
            Else
                RoofAntiSagBase1.GetEavesBraceData(EavesBraceData, "Standard_1")
            End If
        End If

        ' Diagonal brace parameters come from one row keyed on the standard key. Its columns are
        ' assigned to offset, shortening, hole pitch and bolt diameter as read.
        tmOdbc.SetCurrent("AstorRules.UK_SPT_CR_Accessories_DiagBrace")
        tmOdbc.SetCurrentKey("DB_Side_Std_" & RailData.StandardKEY)

        m_DiagonalBrace = New DiagonalBrace()
        m_DiagonalBrace.SectionName = tmOdbc.GetAt(1)
        m_DiagonalBrace.OffsetZ = tmOdbc.GetAt(3)
        m_DiagonalBrace.ShortenAtStart = tmOdbc.GetAt(4)
        m_DiagonalBrace.ShortenAtEnd = tmOdbc.GetAt(5)
        m_DiagonalBrace.HolesPitchX = tmOdbc.GetAt(6)
        m_DiagonalBrace.BoltsDiameter = tmOdbc.GetAt(10)

        Dim tmOdbcSection As New OdbcTable

        ' The section key read above is resolved to the actual section name and class through a
        ' second table.
        tmOdbcSection.SetCurrent("AstorRules.UK_SPT_CR_Accessories_Sections")
        tmOdbcSection.SetCurrentKey(m_DiagonalBrace.SectionName)
        m_DiagonalBrace.SectionName = CStr(tmOdbcSection.GetAt(1))
        m_DiagonalBrace.ClassName = tmOdbcSection.GetAt(2)


        ' Equal fixing copies the left-side settings to the right before any brace is created.
        If SideDiagonalBraceTopFixingEqualBothSides Then
            SideDiagonalBraceTopFixingRight = SideDiagonalBraceTopFixingLeft
            SideDiagonalBraceBoltPositionXRight = SideDiagonalBraceBoltPositionXLeft

        End If


        Dim DistFromReferenceFaceToSettingOutAcc As Double = 0.0
        m_RailCount = 0
        m_RowCount = 0
        ' Column NumberOfRows holds the flag saying whether the rail gap is a brace
        ' level. The lower columns record, for each strut row, whether a brace was created.
        ReDim m_IsDiagonalBrace(NumberOfRails - 1, NumberOfRows + 1)
        Dim BraceLevels As String()
        DiagonalBraceRailLevels = Me.DiagonalBraceRailLevels
        ' Gap k, between rails k and k+1, is flagged when the list contains k+1. Non-numeric
        ' pieces, such as the empty one after a trailing comma, are ignored. For example, "1,3,7,"
        ' flags gaps 0, 2 and 6.
        BraceLevels = DiagonalBraceRailLevels.Split(",")
        For m_RailCount = 0 To NumberOfRails - 2
            m_IsDiagonalBrace(m_RailCount, NumberOfRows) = False
            For Each RailLevel As String In BraceLevels
                If IsNumeric(RailLevel) Then
                    If CInt(RailLevel) = m_RailCount + 1 Then
                        m_IsDiagonalBrace(m_RailCount, NumberOfRows) = True
                        Exit For
                    End If
                End If
            Next
        Next
        Dim IsDiagonalBrace As Boolean
        DistFromReferenceFaceToSettingOutAcc = 0.0
        IsDiagonalBrace = False
        ' For flagged gaps, each row gets a brace attempt at its accumulated distance along the
        ' bay, with the gaps before and after the row. m_SettingOut(row + 1) exists because rows
        ' are one fewer than the stored gaps.
        For m_RailCount = 0 To NumberOfRails - 2
            IsDiagonalBrace = False
            For m_RowCount = 0 To NumberOfRows - 1
                DistFromReferenceFaceToSettingOutAcc += m_SettingOut(m_RowCount)
                If m_IsDiagonalBrace(m_RailCount, NumberOfRows) Then
                    m_IsDiagonalBrace(m_RailCount, m_RowCount) = False
                    m_IsDiagonalBrace(m_RailCount, m_RowCount) = CreateTalvedexSideDiagonalBrace(m_SettingOut(m_RowCount), DistFromReferenceFaceToSettingOutAcc, m_SettingOut(m_RowCount + 1), TopStrutTypename)
                    If m_IsDiagonalBrace(m_RailCount, m_RowCount) Then
                        IsDiagonalBrace = True
                    End If
                End If
            Next
            ' Reports a flagged gap where no row produced a brace, filling in the rail number and
            ' the angle limits.
            If m_IsDiagonalBrace(m_RailCount, NumberOfRows) And IsDiagonalBrace = False Then
                MsgBox(String.Format(DatabaseUtilities.GetGUIString(83593) & " " & DatabaseUtilities.GetGUIString(83599) & " " & DatabaseUtilities.GetGUIString(83596), m_RailCount + 1, MinAngleOfDiagonalBrace, MaxAngleOfDiagonalBrace), MsgBoxStyle.Information, ApplicationTitle)
            End If
            ' The distance restarts from zero for each rail gap.
            DistFromReferenceFaceToSettingOutAcc = 0.0
        Next

        Dim strStrut As String
        Dim StrutData As ColdRolledStrut
        For m_RailCount = 0 To NumberOfRails - 2
            DistFromReferenceFaceToSettingOutAcc = 0.0
            For m_RowCount = 0 To NumberOfRows - 1


                DistFromReferenceFaceToSettingOutAcc += m_SettingOut(m_RowCount)

                ' Row index 1 uses the second strut's type and data; every other row uses the top
                ' strut. Type codes outside the four cases create nothing.
                If m_RowCount = 1 Then
                    strStrut = BtmStrutTypename
                    StrutData = m_AltStrutData
                Else
                    strStrut = TopStrutTypename
                    StrutData = m_StrutData
                End If

                Select Case strStrut
                    Case "SRS"
                        CreateTalvedexSRS(DistFromReferenceFaceToSettingOutAcc, StrutData)
                    Case "RCR"
                        CreateTalvedexRCR(DistFromReferenceFaceToSettingOutAcc, StrutData)
                    Case "PJR"
                        CreateTalvedexPJR(DistFromReferenceFaceToSettingOutAcc, StrutData)
                    Case "HCS"
                        CreateTalvedexHCS(DistFromReferenceFaceToSettingOutAcc, StrutData)
                End Select

            Next
        Next

        ' For the eaves, m_RailCount points at the last rail and each strut creator gets the eaves
        ' flag. An RCR type is created through CreateTalvedexSRS with an extra flag.
        m_RailCount = NumberOfRails - 1
        If IsEavesBeam AndAlso EavesHangerStrut Then
            DistFromReferenceFaceToSettingOutAcc = 0
            For m_RowCount = 0 To NumberOfRows - 1

                DistFromReferenceFaceToSettingOutAcc += m_SettingOut(m_RowCount)

                If m_RowCount = 1 Then
                    strStrut = BtmStrutTypename
                    StrutData = m_AltStrutData
                Else
                    strStrut = TopStrutTypename
                    StrutData = m_StrutData
                End If

                Select Case strStrut
                    Case "SRS"
                        CreateTalvedexSRS(DistFromReferenceFaceToSettingOutAcc, StrutData, True)
                    Case "RCR"
                        CreateTalvedexSRS(DistFromReferenceFaceToSettingOutAcc, StrutData, True, True)
                    Case "PJR"
                        CreateTalvedexPJR(DistFromReferenceFaceToSettingOutAcc, StrutData, True)
                    Case "HCS"
                        CreateTalvedexHCS(DistFromReferenceFaceToSettingOutAcc, StrutData, True)
                End Select

            Next
        End If

        ' The list is rebuilt from the flags, so it holds only in-range gaps, in ascending order,
        ' without duplicates, each followed by a comma. The flags record requested levels, not
        ' whether a brace was actually created.
        DiagonalBraceRailLevels = ""
        For m_RailCount = 0 To NumberOfRails - 2
            If m_IsDiagonalBrace(m_RailCount, NumberOfRows) Then
                DiagonalBraceRailLevels &= (m_RailCount + 1).ToString & ","
            End If
        Next
        Me.DiagonalBraceRailLevels = DiagonalBraceRailLevels

    End Sub

    ''' <summary>
    ''' Create Side Diagonal Brace
    ''' </summary>
    Private Function CreateTalvedexSideDiagonalBrace(ByVal PreSettingOut As Double, ByVal SettingOut As Double, ByVal PostSettingOut As Double, ByVal strutType As String, Optional ByVal forEaves As Boolean = False, Optional IsTest As Boolean = False) As Boolean
        ' The mesh frame is a copy of the system frame moved along its X axis by SettingOut, the
        ' accumulated row distance. Its local Y axis is then used to locate points on the rails at
        ' this row.
        Dim MeshLinePosition As New CS3d
        MeshLinePosition.setFrom(SystemCS)

        Dim LineDirection As New Vector3d
        Dim MeshLinePositionOrigin As New Point3d
        LineDirection.setFrom(MeshLinePosition.XAxis)
        LineDirection.Normalize()
        LineDirection.Multiply(SettingOut)

        MeshLinePositionOrigin.setFrom(MeshLinePosition.Origin)
        MeshLinePositionOrigin.Add(LineDirection)

        MeshLinePosition.Origin = MeshLinePositionOrigin

        Dim PtOnRail1 As New Point3d
        Dim PtOnRail2 As New Point3d
        Dim pastBeam As StraightBeam
        Dim curBeam As StraightBeam
        ' The two beams are the rails on either side of gap m_RailCount, or the last side rail and
        ' the eaves beam for the eaves case.
        If forEaves Then
            pastBeam = SideRails(SideRails.Count - 1)
            curBeam = EavesBeam
        Else
            pastBeam = SideRails(m_RailCount)
            curBeam = SideRails(m_RailCount + 1)
        End If

        ' A point far out on +Y at gauge-line depth in Z, with an axis along Y, finds the gauge
        ' point on pastBeam. A missed intersection cancels the rule.
        PtOnRail1.Create(0, 9999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        PtOnRail1.TransformBy(MeshLinePosition.Matrix3d)
        Dim MeshZeroAxis As New Axis
        MeshZeroAxis.Direction.setFrom(MeshLinePosition.YAxis)
        MeshZeroAxis.Origin.setFrom(PtOnRail1)

        Dim IntPoint1 As New Point3d
        If Not MeshZeroAxis.IntersectWithBeam(pastBeam, IntPoint1, eBodyContext.eGeneral, True) Then Throw New CancelRuleException()

        PtOnRail1.setFrom(IntPoint1)
        If forEaves Then
            ' For the eaves, the intersection is taken at Height - 10 and later moved along Z back
            ' to the gauge depth, so both points end up at the same depth.
            PtOnRail2.Create(0, -9999999, RailData.Height - 10)
        Else
            PtOnRail2.Create(0, -9999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        End If

        PtOnRail2.TransformBy(MeshLinePosition.Matrix3d)
        MeshZeroAxis.Direction.setFrom(MeshLinePosition.YAxis)
        ' The axis is reversed and started far out on -Y to find the matching point on curBeam.
        MeshZeroAxis.Direction.Multiply(-1)
        MeshZeroAxis.Origin.setFrom(PtOnRail2)
        If Not MeshZeroAxis.IntersectWithBeam(curBeam, IntPoint1, eBodyContext.eGeneral, True) Then Throw New CancelRuleException()

        PtOnRail2.setFrom(IntPoint1)
        If forEaves Then
            LineDirection.setFrom(MeshLinePosition.ZAxis)
            LineDirection.Normalize()
            LineDirection.Multiply(RailData.GaugeLine1 + RailData.GaugeLine2 - (RailData.Height - 10))
            PtOnRail2.Add(LineDirection)
        End If

        Dim CreateDiagTop As Boolean = False
        Dim HasTopv As Boolean = False
        Dim HasBottomv As Boolean = False
        ' Rows before the middle get one brace toward the previous gap (-1, PreSettingOut) and
        ' rows after it get one toward the next gap (+1, PostSettingOut). The exact middle row
        ' exists only for an odd row count and gets both. With 3 rows the middle is 2: index 0
        ' goes -1, index 2 goes +1, and index 1 gets both with CreateDiagTop True. With 2 rows,
        ' index 0 goes -1 and index 1 goes +1. With 1 row, index 0 gets both with CreateDiagTop
        ' False.
        If m_RowCount + 1 < (m_NumberOfRows + 1) / 2 Then
            HasTopv = CreateSingleTalvedexBrace(-1, PreSettingOut, PtOnRail1, PtOnRail2, strutType, False, pastBeam, curBeam, forEaves, IsTest)
        ElseIf m_RowCount + 1 > (m_NumberOfRows + 1) / 2 Then
            HasBottomv = CreateSingleTalvedexBrace(+1, PostSettingOut, PtOnRail1, PtOnRail2, strutType, False, pastBeam, curBeam, forEaves, IsTest)
        Else
            If m_NumberOfRows > 2 Then
                CreateDiagTop = True
            End If
            HasTopv = CreateSingleTalvedexBrace(-1, PreSettingOut, PtOnRail1, PtOnRail2, strutType, CreateDiagTop, pastBeam, curBeam, forEaves, IsTest)
            HasBottomv = CreateSingleTalvedexBrace(+1, PostSettingOut, PtOnRail1, PtOnRail2, strutType, CreateDiagTop, pastBeam, curBeam, forEaves, IsTest)
        End If
        ' Returns True when at least one side produced a brace.
        If HasTopv OrElse HasBottomv Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
