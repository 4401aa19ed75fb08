' Builds one non-restrained cold-rolled strut between purlins m_PurlinCount and m_PurlinCount + 1,
' together with its two end cleats, the strut end shortenings, a weld and the bolt patterns. The
' system CS is shifted along its X axis by the setting-out distance and cast onto both purlins to
' find the two attachment points, and every later part is placed from those points. Each created
' object is added to ResultObjects. Bolt patterns are shared across calls through
' m_StrutFixingBolts, indexed by row and purlin, so a strut's End1 cleat reuses any pattern
' already in its slot, such as the End2 bolts stored by a call with m_PurlinCount one lower.
Imports System.Diagnostics.SymbolStore
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports DSCPROFILESACCESSCOMLib
Imports Microsoft.VisualBasic.FileIO

Partial Public Class TalvedexRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1
#Region "Create Beam"
    ''' <summary>
    ''' CleatType "AD" makes the End1 cleat a half-length ridge cleat and "RD" does the same at
    ''' End2; any other value, including the default empty string, gives centred standard cleats at
    ''' both ends. Throws CancelRuleException when the probe axis misses either purlin.
    ''' </summary>
    Private Sub CreateTalvedexNonRestrainedStrut(ByVal SettingOut As Double, ByVal StrutData As ColdRolledStrut, Optional ByVal CleatType As String = "")
        Dim FinalCs = New DSCGEOMCOMLib.CS3d()
        Dim TmpVec = New DSCGEOMCOMLib.Vector3d()
        Dim TmpPoint = New DSCGEOMCOMLib.Point3d()
        'Find the position of the strut
        FinalCs.setFrom(SystemCS)
        'Translate the final CS in global X by SeetingOut
        TmpVec.setFrom(FinalCs.XAxis)
        TmpVec.Normalize()
        TmpVec.Multiply(SettingOut)
        TmpPoint.setFrom(FinalCs.Origin)
        TmpPoint.Add(TmpVec)
        FinalCs.Origin = TmpPoint
        'Find the centerline of the purlins
        Dim PurlinStart As New DSCGEOMCOMLib.Point3d
        Dim PurlinEnd As New DSCGEOMCOMLib.Point3d
        ' Local point far out along +Y at height GaugeLine1 + GaugeLine2 / 2 (the division binds
        ' first), so a ray cast back along -Y can cross both purlins; TransformBy moves it into
        ' global coordinates.
        PurlinStart.Create(0, 999999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        PurlinStart.TransformBy(FinalCs.Matrix3d)
        Dim YAxis As New Axis
        YAxis.Direction.setFrom(FinalCs.YAxis)
        YAxis.Direction.Multiply(-1)
        YAxis.Origin.setFrom(PurlinStart)
        Dim TmpOrigin As New DSCGEOMCOMLib.Point3d
        ' The hit on purlin m_PurlinCount becomes PurlinStart; TmpOrigin is then reused as the out
        ' parameter for the next purlin.
        If (Not YAxis.IntersectWithBeam(Purlins(m_PurlinCount), TmpOrigin, eBodyContext.BC_NULL)) Then Throw New CancelRuleException
        PurlinStart.setFrom(TmpOrigin)
        If (Not YAxis.IntersectWithBeam(Purlins(m_PurlinCount + 1), TmpOrigin, eBodyContext.BC_NULL)) Then Throw New CancelRuleException
        PurlinEnd.setFrom(TmpOrigin)

        Dim StrutCs = New DSCGEOMCOMLib.CS3d()
        Dim StrutEndCleatPoint1 = New DSCGEOMCOMLib.Point3d
        Dim StrutEndCleatPoint2 = New DSCGEOMCOMLib.Point3d
        'Create the Cleat End1
        StrutEndCleatPoint1.setFrom(PurlinStart)
        TmpVec.setFrom(FinalCs.XAxis)
        TmpVec.Normalize()
        TmpVec.Multiply(StrutData.Cleat.Offset * -1)
        StrutEndCleatPoint1.Add(TmpVec)
        TmpVec.setFrom(FinalCs.ZAxis)
        TmpVec.Normalize()
        ' Point1 is raised half the cleat length along Z, and TmpVec keeps this +L/2 vector for
        ' the branch below.
        TmpVec.Multiply(StrutData.Cleat.Lenght / 2)
        StrutEndCleatPoint1.Add(TmpVec)
        StrutEndCleatPoint2.setFrom(StrutEndCleatPoint1)

        Dim IsEnd1RidgeCleat As Boolean = 0
        ' Standard: Point2 = Point1 - L along Z, so with Lenght 100 the cleat spans +50 to -50
        ' about the purlin point. "AD": Point2 = Point1 - L/2, so the ridge cleat spans only +50
        ' down to 0.
        If CleatType = "AD" Then
            TmpVec.Multiply(-1) 'direction
            IsEnd1RidgeCleat = True
        Else
            TmpVec.Multiply(-2)
        End If

        StrutEndCleatPoint2.Add(TmpVec)
        StrutCs.setFrom(FinalCs)
        ' End2 below skips the Z rotation, so the two cleats face opposite ways.
        StrutCs.RotateCSAroundZ(Math.PI)
        StrutCs.RotateCSAroundX(Math.PI / 2)
        Dim StrutEndCleat_Beam As StraightBeam
        If IsEnd1RidgeCleat = True Then
            m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#18" & m_PurlinCount & m_RowCount)
            EnableBeamAttributes(m_StrutEndCleatRole)
            StrutEndCleat_Beam = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_StrutEndCleatRole, StrutEndCleatPoint1, StrutEndCleatPoint2, StrutCs)
        Else
            m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#28" & m_PurlinCount & m_RowCount)
            EnableBeamAttributes(m_StrutEndCleatRole)
            StrutEndCleat_Beam = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, StrutEndCleatPoint1, StrutEndCleatPoint2, StrutCs)
        End If
        StrutEndCleat_Beam.refAxis = eProfRefAxis.PRA_GC
        StrutEndCleat_Beam.Material = StrutEndCleatMaterial
        StrutEndCleat_Beam.Coating = StrutEndCleatCoating
        StrutEndCleat_Beam.Denotation = StrutEndCleatName
        StrutEndCleat_Beam.Note = StrutEndCleatOthers
        ' ItemNumber is left as it is when no commodity is configured.
        If StrutEndCleatCommodity <> "" Then StrutEndCleat_Beam.ItemNumber = StrutEndCleatCommodity
        ResultObjects.Add(StrutEndCleat_Beam)
        'Create the other cleat End2
        YAxis.Direction.Multiply(-1)
        YAxis.Origin.setFrom(PurlinStart)
        If (Not YAxis.IntersectWithBeam(Purlins(m_PurlinCount + 1), StrutEndCleatPoint1, eBodyContext.BC_NULL)) Then Throw New CancelRuleException
        TmpVec.setFrom(FinalCs.XAxis)
        TmpVec.Normalize()
        TmpVec.Multiply(StrutData.Cleat.Offset * -1)
        StrutEndCleatPoint1.Add(TmpVec)
        TmpVec.setFrom(FinalCs.ZAxis)
        TmpVec.Normalize()
        Dim IsEnd2RidgeCleat As Boolean = 0
        ' "RD": Point2 = Point1 with a -L/2 vector, so for Lenght 100 the ridge cleat spans 0 to
        ' -50, the half opposite an End1 ridge cleat. Otherwise Point1 is raised L/2 and the cleat
        ' spans +50 to -50 as at End1.
        If CleatType = "RD" Then
            StrutEndCleatPoint2.setFrom(StrutEndCleatPoint1)
            TmpVec.Multiply(StrutData.Cleat.Lenght / -2)
            IsEnd2RidgeCleat = True
        Else
            TmpVec.Multiply(StrutData.Cleat.Lenght / 2)
            StrutEndCleatPoint1.Add(TmpVec)
            StrutEndCleatPoint2.setFrom(StrutEndCleatPoint1)
            TmpVec.Multiply(-2)
        End If
        StrutEndCleatPoint2.Add(TmpVec)
        StrutCs.setFrom(FinalCs)
        StrutCs.RotateCSAroundX(Math.PI / 2)
        Dim StrutEndCleat_Beam1 As StraightBeam
        If IsEnd2RidgeCleat = True Then
            m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#38" & m_PurlinCount & m_RowCount & m_RowCount)
            EnableBeamAttributes(m_StrutEndCleatRole)
            ' Start and end are passed in reverse order compared with End1.
            StrutEndCleat_Beam1 = ThisJoint.CreateStraightBeam(StrutData.RidgeCleatClassName, StrutData.RidgeCleatSectionName, m_StrutEndCleatRole, StrutEndCleatPoint2, StrutEndCleatPoint1, StrutCs)
        Else
            m_StrutEndCleatRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#48" & m_PurlinCount & m_RowCount & m_RowCount)
            EnableBeamAttributes(m_StrutEndCleatRole)
            StrutEndCleat_Beam1 = ThisJoint.CreateStraightBeam(StrutData.Cleat.ClassName, StrutData.Cleat.SectionName, m_StrutEndCleatRole, StrutEndCleatPoint2, StrutEndCleatPoint1, StrutCs)
        End If
        StrutEndCleat_Beam1.refAxis = eProfRefAxis.PRA_GC
        StrutEndCleat_Beam1.Material = StrutEndCleatMaterial
        StrutEndCleat_Beam1.Coating = StrutEndCleatCoating
        StrutEndCleat_Beam1.Denotation = StrutEndCleatName
        StrutEndCleat_Beam1.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then StrutEndCleat_Beam1.ItemNumber = StrutEndCleatCommodity
        ResultObjects.Add(StrutEndCleat_Beam1)
        'Strut
        Dim CleatWidth As Double = StrutEndCleat_Beam1.getProfType().getGeometricalData(eProfCommonData.PCD_WIDTH)
        StrutEndCleatPoint1.setFrom(PurlinStart)
        StrutEndCleatPoint2.setFrom(PurlinEnd)
        TmpVec.setFrom(FinalCs.ZAxis)
        TmpVec.Normalize()
        TmpVec.Multiply(StrutData.Offset)
        StrutEndCleatPoint1.Add(TmpVec)
        StrutEndCleatPoint2.Add(TmpVec)
        TmpVec.setFrom(FinalCs.XAxis)
        TmpVec.Normalize()
        ' Cleats sit at -Cleat.Offset along X, so moving the strut by CleatWidth - Cleat.Offset
        ' puts it one cleat width past them: width 50 and offset 10 place cleats at -10 and the
        ' strut at +40.
        TmpVec.Multiply(CleatWidth - StrutData.Cleat.Offset)
        StrutEndCleatPoint1.Add(TmpVec)
        StrutEndCleatPoint2.Add(TmpVec)
        StrutCs.setFrom(FinalCs)
        ' CSRotation is given in degrees.
        StrutCs.RotateCSAroundY(StrutData.CSRotation * Math.PI / 180)
        m_StrutRole = ASBaseLibrary.ConstructionHelpers.ConstructRole(AngleStrutModelRoleName & "#1" & m_PurlinCount & m_RowCount)
        EnableBeamAttributes(m_StrutRole)
        Dim Strut_Beam As StraightBeam = ThisJoint.CreateStraightBeam(StrutData.ClassName, StrutData.SectionName, m_StrutRole, StrutEndCleatPoint1, StrutEndCleatPoint2, StrutCs)
        Strut_Beam.refAxis = eProfRefAxis.PRA_GC
        Strut_Beam.Material = AngleStrutMaterial
        Strut_Beam.Coating = AngleStrutCoating
        Strut_Beam.Denotation = AngleStrutName
        Strut_Beam.Note = AngleStrutOthers
        If AngleStrutCommodity <> "" Then Strut_Beam.ItemNumber = AngleStrutCommodity
        Strut_Beam.IsMainPart = True
        Strut_Beam.MainPartPrefix = AngleStrutPrefix
        Strut_Beam.Assembly = LotOrPhase
        ResultObjects.Add(Strut_Beam)
        'Create the Strut Cut at End1
        Dim CutPlane = New DSCGEOMCOMLib.plane()
        Dim cut1 As BeamShortening
        CutPlane.CreateFromPointAndNormal(PurlinStart, FinalCs.YAxis)
        CutPlane.Translate(StrutData.EndGap)
        cut1 = Strut_Beam.addBeamShortening(eBeamEnd.BE_EndStart, CutPlane)
        ResultObjects.Add(cut1)
        'Create the Strut Cut at End2
        CutPlane.CreateFromPointAndNormal(PurlinEnd, FinalCs.YAxis)
        ' End2 plane is moved the opposite way by EndGap plus the purlin Thickness; CutPlane is
        ' kept for the weld point below.
        CutPlane.Translate((StrutData.EndGap + PurlinData.Thickness) * -1)
        cut1 = Strut_Beam.addBeamShortening(eBeamEnd.BE_EndEnd, CutPlane)
        ResultObjects.Add(cut1)
        'Create Weld between the cleat End2 and the Strut
        Dim TmpPoint3 = New DSCGEOMCOMLib.Point3d
        TmpPoint3.setFrom(StrutEndCleatPoint2)
        ' The weld point is the strut's End2 line point projected onto the End2 cut plane, i.e. on
        ' the trimmed strut end.
        TmpPoint3.orthoProject(CutPlane)
        Dim Weld_BeamArray = ThisJoint.CreateObjectsArray()
        Weld_BeamArray.Add(Strut_Beam)
        Weld_BeamArray.Add(StrutEndCleat_Beam1)
        Dim Weld_R = ThisJoint.CreateWeld(m_WeldRole, UpperWeldType, UpperWeldSize, TmpPoint3, FinalCs)
        Weld_R.AssemblyLocation = eAssembleLocation.AL_SECONDARY
        Weld_R.ChangeSeamType(eWeldSeam.WSEAM_UPPER, UpperWeldType, UpperWeldShape, UpperWeldPreparation, UpperWeldSize, LowerWeldUpperDist)
        Weld_R.ChangeSeamType(eWeldSeam.WSEAM_LOWER, LowerWeldType, LowerWeldShape, LowerWeldPreparation, LowerWeldSize, LowerWeldUpperDist)
        Weld_R.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        ' The End1 cleat joins the array only after the seams are set, so the single weld object
        ' connects the strut with both cleats.
        Weld_BeamArray.Add(StrutEndCleat_Beam)
        Weld_R.Connect(Weld_BeamArray, eAssembleLocation.AL_SECONDARY)
        ResultObjects.Add(Weld_R)
        'Create the bolts between strut and the purlin
        Dim Strut_BoltMatrix As Bolt
        Dim BoltArray As AstObjectsArr
        BoltArray = ThisJoint.CreateObjectsArray()
        BoltArray.Add(StrutEndCleat_Beam)
        Dim BoltY As Integer = StrutData.NumberOfBolts_Y
        ' Empty slot: create a pattern at PurlinStart and connect it to the purlin as well. Filled
        ' slot: reuse the stored pattern and connect only this End1 cleat to it.
        If m_StrutFixingBolts(m_RowCount, m_PurlinCount) Is Nothing Then
            TmpPoint.setFrom(PurlinStart)
            ' A ridge cleat gets one bolt row, moved +GaugeLine2/2 along Z onto the upper half
            ' that the "AD" cleat covers.
            If IsEnd1RidgeCleat Then
                BoltY = 1
                TmpVec.setFrom(SystemCS.ZAxis())
                TmpVec.Normalize()
                TmpVec.Multiply(PurlinData.GaugeLine2 / 2)
                TmpPoint.Add(TmpVec)
            End If
            ' FinalCs is rebuilt from SystemCS, dropping the setting-out shift except through the
            ' bolt point used as origin.
            FinalCs.setFrom(SystemCS)
            FinalCs.Origin = TmpPoint
            FinalCs.RotateCSAroundX(-Math.PI / 2)
            Strut_BoltMatrix = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X, BoltY, StrutData.BoltDiameter, FinalCs)
            Strut_BoltMatrix.AssemblyLocation = eAssembleLocation.AL_PRIMARY
            Strut_BoltMatrix.BoltSet = BoltAssembly
            Strut_BoltMatrix.SetHoleTolerance(2)
            ' Stored so later calls with the same row and purlin reuse it.
            m_StrutFixingBolts(m_RowCount, m_PurlinCount) = Strut_BoltMatrix
            BoltArray.Add(Purlins(m_PurlinCount))
        Else
            Strut_BoltMatrix = m_StrutFixingBolts(m_RowCount, m_PurlinCount)
        End If
        Strut_BoltMatrix.Connect(BoltArray, eAssembleLocation.AL_PRIMARY)
        ResultObjects.Add(Strut_BoltMatrix)
        'Create the bolts between Intermediate Cleat and the Strut
        FinalCs.setFrom(SystemCS)
        FinalCs.RotateCSAroundX(-Math.PI / 2)
        TmpPoint.setFrom(PurlinEnd)
        BoltY = StrutData.NumberOfBolts_Y
        ' An End2 ridge cleat gets one row moved -GaugeLine2/2, onto the lower half that the "RD"
        ' cleat covers.
        If IsEnd2RidgeCleat Then
            BoltY = 1
            TmpVec.setFrom(SystemCS.ZAxis())
            TmpVec.Normalize()
            TmpVec.Multiply(PurlinData.GaugeLine2 / -2)
            TmpPoint.Add(TmpVec)
        End If
        FinalCs.Origin = TmpPoint

        ' On a standard roof, the strut whose End2 is the last purlin (m_PurlinCount =
        ' NumberOfPurlins - 2) has its End2 bolt CS turned 180° about Y.
        If RoofCondition = "Standard" Then
            If m_PurlinCount = NumberOfPurlins - 2 Then FinalCs.RotateCSAroundY(Math.PI)
        End If

        Dim Strut_BoltMatrix2 As Bolt
        Strut_BoltMatrix2 = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole, BoltGrade, BoltType, StrutData.HolesPitch_X, PurlinData.GaugeLine2, StrutData.NumberOfBolts_X, BoltY, StrutData.BoltDiameter, FinalCs)
        Strut_BoltMatrix2.AssemblyLocation = eAssembleLocation.AL_PRIMARY
        Strut_BoltMatrix2.BoltSet = BoltAssembly
        Strut_BoltMatrix2.SetHoleTolerance(2)
        BoltArray = ThisJoint.CreateObjectsArray()
        BoltArray.Add(StrutEndCleat_Beam1)
        BoltArray.Add(Purlins(m_PurlinCount + 1))
        ' This always overwrites slot m_PurlinCount + 1, where a call with m_PurlinCount one
        ' higher finds it for its End1 cleat.
        m_StrutFixingBolts(m_RowCount, m_PurlinCount + 1) = Strut_BoltMatrix2
        Strut_BoltMatrix2.Connect(BoltArray, eAssembleLocation.AL_PRIMARY)
        ResultObjects.Add(Strut_BoltMatrix2)

        If RoofCondition = "Standard" Then
            ' In the same last-purlin case the cleat width is added to the bolt binding length.
            If m_PurlinCount = NumberOfPurlins - 2 Then Strut_BoltMatrix2.BindingLengthAddition = CleatWidth
        End If
    End Sub
#End Region
End Class
