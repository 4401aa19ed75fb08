' Builds bracing between two adjacent purlins: a restrained strut with its end trims and bolt hole
' patterns, and a diagonal brace whose sides are made by CreateSingleBrace. Both builders copy
' SystemCS, shift its origin along X by SettingOut, and cast an axis along Y to find points on
' Purlins(m_PurlinCount) and Purlins(m_PurlinCount + 1). A missed intersection throws
' CancelRuleException. Both read shared state such as m_PurlinCount, m_RowCount, m_NumberOfRows
' and PurlinData, and add created objects to ResultObjects. GetCleatWebBolt picks from a cleat's
' connected objects the bolt whose Z axis is parallel to the eaves beam's Y axis.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Reflection
Imports System.Security
Imports System.IO
Imports System.Windows.Forms
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.VectorHelpers
Imports ASBaseLibrary.ModelValidation
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib


Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

    ''' <summary>
    ''' Returns Nothing when the cleat has no connected objects or when none of them matches.
    ''' </summary>
    Private Function GetCleatWebBolt(ByVal cleat As StraightBeam) As Bolt
        Dim Result As Bolt = Nothing
        Dim ConnectedObjects As AstObjectsArr = cleat.GetConnectedObjects()
        If ConnectedObjects Is Nothing OrElse ConnectedObjects.Count < 1 Then
            Return Result
        End If

        ' If neither IsEavesBeam nor IsRidgeEavesBeam is True, EavCS stays a default CS3d, and the
        ' parallel test uses its default Y axis.
        Dim EavCS As New CS3d
        If (IsEavesBeam = True) Then
            EavCS = EavesBeam.getSysCSStart()
        ElseIf (IsRidgeEavesBeam = True) Then
            EavCS = RidgeEavesBeam.getSysCSStart()
        End If

        Dim CurObjIndex As Integer = 0
        Dim CurBoltCS As New CS3d
        Dim CurObject As AstObject
        Dim CurBolt As Bolt

        For CurObjIndex = 0 To ConnectedObjects.Count - 1
            CurObject = ConnectedObjects.Item(CurObjIndex)
            ' Only anchors and rectangular or round washers are taken as bolt candidates; the next
            ' line converts the object to Bolt.
            If CurObject.IsKindOf(eClassType.ClassType_Anchor) OrElse CurObject.IsKindOf(eClassType.ClassType_RectWasher) OrElse CurObject.IsKindOf(eClassType.ClassType_RoundWasher) Then
                CurBolt = CurObject
                ' Exit For keeps the first match, so when several bolts qualify, the lowest index
                ' wins.
                If CurBolt.cs.ZAxis.IsParallelWith(EavCS.YAxis) Then
                    Result = CurBolt
                    Exit For
                End If
            End If
        Next

        Return Result
    End Function
    ''' <summary>
    ''' Returns at once when SagbarType is "None"; otherwise it builds one strut from the current
    ''' purlin to the next and trims both ends by StrutData.EndGap.
    ''' </summary>
    Private Sub CreateTalvedexRestrainedStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut)
        If SagbarType = "None" Then
            Return
        End If

        Dim CS_XParallelSag As New CS3d
        CS_XParallelSag.setFrom(SystemCS)

        Dim CS3dDisplace As New Vector3d
        Dim CS3dOriginDisplace As New Point3d

        'Cs of web sagbar   
        CS3dDisplace.setFrom(CS_XParallelSag.XAxis)
        ' The strut plane moves SettingOut along the system X axis; for example, 1500 shifts the
        ' origin 1500 units along X.
        CS3dDisplace.Normalize()
        CS3dDisplace.Multiply(SettingOut)
        CS3dOriginDisplace.setFrom(CS_XParallelSag.Origin)
        CS3dOriginDisplace.Add(CS3dDisplace)
        CS_XParallelSag.Origin = CS3dOriginDisplace

        Dim MidPTPurlin1 As New Point3d
        Dim MidPTPurlin2 As New Point3d
        ' The point starts far along -Y so that the Y-direction axis crosses both purlins. Its Z
        ' is the middle of the second gauge band; for example, GaugeLine1 40 and GaugeLine2 60
        ' give Z 70.
        MidPTPurlin1.Create(0, -999999999, PurlinData.GaugeLine1 + (PurlinData.GaugeLine2 / 2))
        MidPTPurlin1.TransformBy(CS_XParallelSag.Matrix3d)
        Dim TempAxis As New Axis
        TempAxis.Direction.setFrom(CS_XParallelSag.YAxis)
        TempAxis.Origin.setFrom(MidPTPurlin1)
        Dim ptAxisBeamInt As New Point3d
        ' The same axis is reused for both purlins, and if either one is missed the whole rule is
        ' cancelled.
        If Not TempAxis.IntersectWithBeam(Purlins(m_PurlinCount), ptAxisBeamInt) Then
            Throw New CancelRuleException
        End If
        MidPTPurlin1.setFrom(ptAxisBeamInt)

        If Not TempAxis.IntersectWithBeam(Purlins(m_PurlinCount + 1), ptAxisBeamInt) Then
            Throw New CancelRuleException
        End If
        MidPTPurlin2.setFrom(ptAxisBeamInt)

        Dim pnt3d1 As New Point3d
        Dim pnt3d2 As New Point3d
        pnt3d1.setFrom(MidPTPurlin1)
        ' The ends are offset by half of GaugeLine2 in opposite Z directions. With the numbers
        ' above, the start moves to Z 100 on the first purlin and the end to Z 40 on the second,
        ' so the strut runs across the band.
        CS3dDisplace.setFrom(CS_XParallelSag.ZAxis)
        CS3dDisplace.Normalize()
        CS3dDisplace.Multiply(PurlinData.GaugeLine2 / 2)
        pnt3d1.Add(CS3dDisplace)
        pnt3d2.setFrom(MidPTPurlin2)
        ' Negating the same vector reuses its length for the opposite offset.
        CS3dDisplace.Multiply(-1)
        pnt3d2.Add(CS3dDisplace)

        ' The role name joins SagbarRoleName, "#1", the purlin index and the row index; for
        ' example, purlin 2 in row 3 appends "#123".
        m_SagBarRole = ConstructRole(Me.SagbarRoleName & "#1" & m_PurlinCount & m_RowCount, eClassType.ClassType_StraightBeam)
        RoofAntiSagBase1.EnableBeamAttributes(m_SagBarRole)

        Dim Strut As StraightBeam
        Strut = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_SagBarRole, pnt3d1, pnt3d2, CS_XParallelSag)
        Strut.Material = SagbarMaterial
        Strut.Coating = SagbarCoating
        Strut.Denotation = SagbarName
        Strut.Note = SagbarOthers
        ' An empty commodity leaves ItemNumber as the beam already has it.
        If (SagbarCommodity <> "") Then
            Strut.ItemNumber = SagbarCommodity
        End If

        Strut.IsMainPart = True
        Strut.MainPartPrefix = SagbarPrefix

        Strut.Assembly = LotOrPhase

        ResultObjects.Add(Strut)

        Dim CS3dMod As CS3d
        Dim BeamShort As BeamShortening
        Dim planeMod As New plane

        ' The start cut plane lies EndGap along the strut's X axis from its start origin, with X
        ' as its normal, so the bar loses EndGap at that end.
        CS3dMod = Strut.getSysCSStart()
        CS3dDisplace.setFrom(CS3dMod.XAxis)
        CS3dDisplace.Normalize()
        CS3dDisplace.Multiply(StrutData.EndGap)
        pnt3d1.setFrom(CS3dMod.Origin)
        pnt3d1.Add(CS3dDisplace)
        planeMod.CreateFromPointAndNormal(pnt3d1, CS3dMod.XAxis)
        BeamShort = Strut.addBeamShortening(eBeamEnd.eStart, planeMod)
        ResultObjects.Add(BeamShort)

        CS3dMod = Strut.getSysCSEnd()
        CS3dDisplace.setFrom(CS3dMod.XAxis)
        CS3dDisplace.Normalize()
        CS3dDisplace.Multiply(StrutData.EndGap)
        ' At the end the offset must point back into the bar, so the vector is negated.
        CS3dDisplace.Multiply(-1)
        pnt3d1.setFrom(CS3dMod.Origin)
        pnt3d1.Add(CS3dDisplace)
        planeMod.CreateFromPointAndNormal(pnt3d1, CS3dMod.XAxis)
        BeamShort = Strut.addBeamShortening(eBeamEnd.eEnd, planeMod)
        ResultObjects.Add(BeamShort)

        CS3dMod.setFrom(CS_XParallelSag)
        Dim FirstPurlin As StraightBeam = Purlins(m_PurlinCount)
        Dim HoleRole As Role
        HoleRole = ThisJoint.CreateRole("Hole")

        pnt3d1.setFrom(MidPTPurlin1)
        Dim HolePattern As Hole
        Dim HolesIn_Y As Integer = StrutData.HolesIn_Y
        ' At the eaves end (first purlin), only one hole row is made, raised by half of GaugeLine2
        ' from the midpoint.
        If IsEavesBeam = True AndAlso m_PurlinCount = 0 Then
            HolesIn_Y = 1
            CS3dDisplace.setFrom(SystemCS.ZAxis)
            CS3dDisplace.Normalize()
            CS3dDisplace.Multiply(PurlinData.GaugeLine2 / 2)
            pnt3d1.Add(CS3dDisplace)
        End If
        CS3dMod.Origin = pnt3d1
        ' The pattern CS is turned a quarter turn about X before it is passed to
        ' CreateHolePattern.
        CS3dMod.RotateCSAroundX(Math.PI / 2)
        ' The hole diameter is the bolt diameter plus 2.
        HolePattern = FirstPurlin.CreateHolePattern(HoleRole, eHoleType.eNomHole, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eStart, CS3dMod)
        ' Rows are GaugeLine2 apart; with HolesIn_Y 2 they sit half a band above and below the
        ' midpoint.
        HolePattern.SetRectangularArrangerInfo(StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.HolesIn_X, HolesIn_Y)
        ResultObjects.Add(HolePattern)

        ' Holes in the second purlin are made only for the last purlin pair, or when
        ' m_IsDiagonalBrace is set for the purlin two ahead.
        If m_PurlinCount = NumberOfPurlins - 2 OrElse ((m_PurlinCount < NumberOfPurlins - 2) AndAlso m_IsDiagonalBrace(m_PurlinCount + 2, m_NumberOfRows)) Then
            HolesIn_Y = StrutData.HolesIn_Y

            CS3dMod.setFrom(CS_XParallelSag)
            CS3dMod.Origin = MidPTPurlin2
            CS3dMod.RotateCSAroundX(Math.PI / 2)
            ' Before a diagonal brace, a single row is placed GaugeLine2/2 below the midpoint of
            ' the second purlin.
            If m_PurlinCount < NumberOfPurlins - 2 AndAlso m_IsDiagonalBrace(m_PurlinCount + 2, m_NumberOfRows) Then
                HolesIn_Y = 1
                pnt3d1.setFrom(MidPTPurlin2)
                CS3dDisplace.setFrom(CS_XParallelSag.ZAxis)
                CS3dDisplace.Normalize()
                CS3dDisplace.Multiply(PurlinData.GaugeLine2 / (-2))
                pnt3d1.Add(CS3dDisplace)
                CS3dMod.Origin = pnt3d1
            End If
            Dim HolePatternSecond As Hole
            HolePatternSecond = Purlins(m_PurlinCount + 1).CreateHolePattern(HoleRole, eHoleType.eNomHole, ePatternArranger.eRectangular, StrutData.BoltDiameter + 2, eBeamEnd.eStart, CS3dMod)
            HolePatternSecond.SetRectangularArrangerInfo(StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.HolesIn_X, HolesIn_Y)
            ResultObjects.Add(HolePatternSecond)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when either side produced a brace, as reported by CreateSingleBrace.
    ''' </summary>
    Private Function CreateTalvedexDiagonalBrace(ByVal PreSettingOut As Double, ByVal SettingOut As Double, ByVal PostSettingOut As Double) As Boolean
        Dim CS_XParallelDiagomalBrace As New CS3d
        CS_XParallelDiagomalBrace.setFrom(SystemCS)

        Dim CS3dDisplace As New Vector3d
        Dim CS3dOriginDisplace As New Point3d

        'Cs of diagonal brace   
        CS3dDisplace.setFrom(CS_XParallelDiagomalBrace.XAxis)
        CS3dDisplace.Normalize()
        CS3dDisplace.Multiply(SettingOut)
        CS3dOriginDisplace.setFrom(CS_XParallelDiagomalBrace.Origin)
        CS3dOriginDisplace.Add(CS3dDisplace)
        CS_XParallelDiagomalBrace.Origin = CS3dOriginDisplace

        Dim pnt3d_PurlinInt1 As New Point3d
        Dim pnt3d_PurlinInt2 As New Point3d

        '---------------------------------------------------- '
        'used to fetch midpt of girt/purlin and orient the cs '
        '---------------------------------------------------- '
        pnt3d_PurlinInt1.Create(0, 999999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 + m_DiagonalBrace.OffsetZ)
        ' The first point lies at the upper gauge line plus OffsetZ on the current purlin. The
        ' second point lies at GaugeLine1 plus OffsetZ on the next purlin, so the brace spans from
        ' one level to the other.
        pnt3d_PurlinInt1.TransformBy(CS_XParallelDiagomalBrace.Matrix3d)
        Dim tempaxis As New Axis
        tempaxis.Direction.setFrom(CS_XParallelDiagomalBrace.YAxis)
        tempaxis.Origin.setFrom(pnt3d_PurlinInt1)
        Dim ptAxisBeamInt As New Point3d
        If Not tempaxis.IntersectWithBeam(Purlins(m_PurlinCount), ptAxisBeamInt) Then
            Throw New CancelRuleException
        End If
        pnt3d_PurlinInt1.setFrom(ptAxisBeamInt)

        pnt3d_PurlinInt2.Create(0, -999999999, PurlinData.GaugeLine1 + m_DiagonalBrace.OffsetZ)
        pnt3d_PurlinInt2.TransformBy(CS_XParallelDiagomalBrace.Matrix3d)
        tempaxis.Direction.setFrom(CS_XParallelDiagomalBrace.YAxis)
        ' The second cast starts far along -Y and points the opposite way.
        tempaxis.Direction.Multiply(-1)
        tempaxis.Origin.setFrom(pnt3d_PurlinInt2)
        If Not tempaxis.IntersectWithBeam(Purlins(m_PurlinCount + 1), ptAxisBeamInt) Then
            Throw New CancelRuleException
        End If
        pnt3d_PurlinInt2.setFrom(ptAxisBeamInt)
        '---------------------------------------------------- '

        Dim BrCreatedPre As Boolean = False
        Dim BrCreatedPost As Boolean = False
        Dim bCreateMultiple As Boolean = False

        'Strut Bar before centre row 
        If m_RowCount + 1 < (m_NumberOfRows + 1) / 2 Then
            BrCreatedPre = CreateSingleBrace(-1, PreSettingOut, pnt3d_PurlinInt1, pnt3d_PurlinInt2, False)

        ElseIf m_RowCount + 1 > (m_NumberOfRows + 1) / 2 Then
            'Strut Bar after centre row 
            BrCreatedPost = CreateSingleBrace(1, PostSettingOut, pnt3d_PurlinInt1, pnt3d_PurlinInt2, False)

        Else
            'Mid row of strut bar 

            'Strut Bar before centre row
            If m_NumberOfRows > 1 Then
                ' The multiple flag is passed to both centre-row calls only when there is more
                ' than one row.
                bCreateMultiple = True
            End If
            BrCreatedPre = CreateSingleBrace(-1, PreSettingOut, pnt3d_PurlinInt1, pnt3d_PurlinInt2, bCreateMultiple)

            'Strut Bar after centre row
            BrCreatedPost = CreateSingleBrace(1, PostSettingOut, pnt3d_PurlinInt1, pnt3d_PurlinInt2, bCreateMultiple)

        End If

        If BrCreatedPre = True OrElse BrCreatedPost = True Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
