' Builds one horizontal strut between two neighbouring side rails, or between the last side rail
' and the eaves beam, with its optional packing plates, end cleats, bolts, two end shortenings and
' the weld joining cleats and strut. A local system is moved along the X axis of SystemCS. An axis
' along its Y axis is intersected first with the front rail and then with the back rail, and the
' two hit points, BottomInto and TopInto, anchor every part made afterwards. Each created object
' goes into ResultObjects. The method also changes class state: SideRailFlushWeb is narrowed when
' a flush-web end needs no plate, and m_StrutFixingBolts keeps the bolt placed at each row and
' rail so that a later call starting at that rail reuses it.
Option Explicit On

Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

#Region "Private Subs"
    ''' <summary>
    ''' settingOut is the distance along the SystemCS X axis at which this strut sits. IsEavesHanger
    ''' switches the rail pair to the last side rail and EavesBeam, uses a dropped cleat at the
    ''' back, and skips the back bolt.
    ''' </summary>
    Private Sub CreateTalvedexHCS(ByVal settingOut As Double,
                              ByVal strutData As ColdRolledStrut,
                              Optional ByVal IsEavesHanger As Boolean = False)
        ' Plate thickness is used both to shift the rail hit points and to widen the strut end
        ' shortenings, so those offsets stay in step.
        Const PackingPlateThickness As Double = 6
        ' csTmp is a copy of SystemCS, so moving its origin below leaves SystemCS unchanged for
        ' the later SystemCS-based offsets.
        Dim csTmp As New CS3d
        csTmp.setFrom(SystemCS)

        Dim vect As New Vector3d
        Dim point As New Point3d
        vect.setFrom(csTmp.XAxis)
        vect.Normalize()
        vect.Multiply(settingOut)

        point.setFrom(csTmp.Origin)
        point.Add(vect)
        csTmp.Origin = point

        Dim BottomInto As DSCGEOMCOMLib.Point3d
        Dim TopInto As DSCGEOMCOMLib.Point3d
        BottomInto = New DSCGEOMCOMLib.Point3d
        TopInto = New DSCGEOMCOMLib.Point3d
        ' The eaves case aims a full GaugeLine2 higher and later drops both hit points by
        ' GaugeLine2/2. With GaugeLine1 = 40 and GaugeLine2 = 60, eaves aims at 100 and ends at
        ' 70, which is the same 40 + 30 = 70 level that the normal case uses directly.
        If IsEavesHanger = True Then
            BottomInto.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2)
        Else
            BottomInto.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        End If
        ' The point is built in csTmp coordinates and then carried into world coordinates, so the
        ' intersection axis below passes through the moved origin.
        BottomInto.TransformBy(csTmp.Matrix3d)

        ' The axis runs along the local Y axis, across the rails, at the chosen gauge height.
        Dim frontRailAxis As New ASBaseLibrary.Axis(csTmp.YAxis, BottomInto)

        Dim frontRail As StraightBeam
        Dim backRail As StraightBeam
        If IsEavesHanger Then
            frontRail = SideRails(SideRails.Count - 1)
            backRail = EavesBeam
        Else
            frontRail = SideRails.Item(m_RailCount)
            backRail = SideRails.Item(m_RailCount + 1)
        End If

        ' Rail thicknesses are read here and used only later, to push the strut ends onto the rail
        ' faces when a flange check fails.
        Dim frontThickness As Double = GetRailThickness(frontRail, ManufacturerName)
        Dim backThickness As Double = GetRailThickness(backRail, ManufacturerName)

        Dim intoPoint As New DSCGEOMCOMLib.Point3d
        ' No part has been created yet, so cancelling here leaves nothing partly built.
        If Not frontRailAxis.IntersectWithBeam(frontRail, intoPoint) Then
            Throw New CancelRuleException
        End If

        ' The second axis starts from the actual hit on the front rail, so the back hit point lies
        ' on the same line.
        BottomInto.setFrom(intoPoint)
        If Not New ASBaseLibrary.Axis(csTmp.YAxis, BottomInto).IntersectWithBeam(backRail, intoPoint) Then
            Throw New CancelRuleException
        End If

        TopInto.setFrom(intoPoint)

        ' Both points drop by GaugeLine2/2 together, so they stay in one line parallel to Y.
        If IsEavesHanger Then
            vect.setFrom(csTmp.ZAxis)
            vect.Normalize()
            vect.Multiply(RailData.GaugeLine2 / -2)
            BottomInto.Add(vect)
            TopInto.Add(vect)
        End If

        'Here PACKPLATES
        Dim point1 As New Point3d
        Dim point2 As New Point3d
        Dim cs As New CS3d
        Dim FrontPackingPlateCreated As Boolean = False
        Dim BackPackingPlateCreated As Boolean = False

        ' The countersunk bolt role is built on every call, but it is used only when a packing
        ' plate is bolted through.
        Dim countersunkBoltRole As Role = ConstructionHelpers.ConstructRole("Bolt#99", eClassType.eClassBolt, False)
        RoofAntiSagBase1.EnableBoltAttributes(countersunkBoltRole)
        Dim FrontPackingPlate As StraightBeam

        ' Only the first strut in a column, at rail index 0, can get a front packing plate, and
        ' only for C sections whose bottom end is still listed in SideRailFlushWeb.
        If m_RailCount = 0 AndAlso IsCSection Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                If CheckRailFlange(csTmp, frontRail, TopInto, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then

                    ' When the flange check passes, no plate is made and the bottom end is struck
                    ' from the shared SideRailFlushWeb. This change persists into the back-plate
                    ' test below and into later calls.
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Top"
                    ElseIf SideRailFlushWeb = "Bottom" Then
                        SideRailFlushWeb = "None"
                    End If

                Else
                    vect.setFrom(csTmp.YAxis)
                    vect.Normalize()
                    vect.Multiply(PackingPlateThickness)
                    ' Moves BottomInto itself, so the front cleat, bolts and strut below all shift
                    ' by PackingPlateThickness too.
                    BottomInto.Add(vect)

                    ' The plate is centred on the moved BottomInto and runs along the SystemCS Z
                    ' axis. With GaugeLine2 = 60, each end lies 60 away, giving a plate 120 long.
                    point1.setFrom(BottomInto)
                    point2.setFrom(BottomInto)
                    vect.setFrom(SystemCS.ZAxis)
                    vect.Normalize()
                    vect.Multiply((RailData.GaugeLine2 + 60) / 2)
                    point1.Add(vect)
                    vect.Multiply(-1)
                    point2.Add(vect)

                    vect.setFrom(csTmp.YAxis)
                    vect.Normalize()
                    ' Puts the plate axis halfway back across the PackingPlateThickness shift.
                    vect.Multiply(-PackingPlateThickness / 2)
                    point1.Add(vect)
                    point2.Add(vect)

                    ' The two quarter turns lay the plate section flat against the rail web.
                    cs.setFrom(csTmp)
                    cs.RotateCSAroundY(1.5707963267948966)
                    cs.RotateCSAroundX(1.5707963267948966)

                    ' The role name carries the rail and row counts so each plate role is distinct
                    ' per strut.
                    m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#10" _
                                         & CStr(m_RailCount) & CStr(m_RowCount), eClassType.eClassBeam, False)
                    RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)
                    FrontPackingPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName,
                                                     strutData.RidgeCleatSectionName, m_PackingPlateRole,
                                                     point1, point2, cs)
                    FrontPackingPlate.Material = PackingPlateMaterial
                    FrontPackingPlate.Coating = PackingPlateCoating
                    FrontPackingPlate.Denotation = PackingPlateName
                    FrontPackingPlate.Note = PackingPlateOthers
                    ' An empty commodity string leaves ItemNumber at whatever the created beam
                    ' already holds.
                    If PackingPlateCommodity <> "" Then FrontPackingPlate.ItemNumber = PackingPlateCommodity
                    ResultObjects.Add(FrontPackingPlate)
                    FrontPackingPlateCreated = True
                End If
            End If
        End If

        Dim BackPackingPlate As StraightBeam
        ' Struts span rail pairs, so NumberOfRails - 2 is the last strut in the column. An eaves
        ' hanger strut at an eaves beam never gets a back plate.
        If m_RailCount = NumberOfRails - 2 AndAlso IsCSection Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                If (IsEavesBeam AndAlso EavesHangerStrut) OrElse CheckRailFlange(csTmp, backRail, BottomInto, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Bottom"
                    ElseIf SideRailFlushWeb = "Top" Then
                        SideRailFlushWeb = "None"
                    End If
                Else
                    ' This mirrors the front plate: TopInto moves back towards the front rail by
                    ' the plate thickness, so the back cleat, back bolt and strut end move with
                    ' it.
                    vect.setFrom(csTmp.YAxis)
                    vect.Normalize()
                    vect.Multiply(-PackingPlateThickness)
                    TopInto.Add(vect)

                    point1.setFrom(TopInto)
                    point2.setFrom(TopInto)
                    vect.setFrom(SystemCS.ZAxis)
                    vect.Normalize()
                    vect.Multiply((RailData.GaugeLine2 + 60) / 2)
                    point1.Add(vect)
                    vect.Multiply(-1)
                    point2.Add(vect)

                    vect.setFrom(csTmp.YAxis)
                    vect.Normalize()
                    ' The positive half-thickness, opposite to the front plate's, puts the plate
                    ' axis midway in the gap that TopInto just left.
                    vect.Multiply(PackingPlateThickness / 2)
                    point1.Add(vect)
                    point2.Add(vect)
                    cs.setFrom(csTmp)
                    cs.RotateCSAroundY(1.5707963267948966)
                    cs.RotateCSAroundX(1.5707963267948966)

                    ' The row count is repeated so this role name differs from the front plate's.
                    m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#10" _
                                         & CStr(m_RailCount) & CStr(m_RowCount) & CStr(m_RowCount), eClassType.eClassBeam, False)
                    ' m_PackingPlateRole now refers to the back plate's role; the front plate's
                    ' role is no longer held in the field.
                    RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)
                    BackPackingPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName,
                                                     strutData.RidgeCleatSectionName, m_PackingPlateRole,
                                                     point1, point2, cs)
                    BackPackingPlate.Material = PackingPlateMaterial
                    BackPackingPlate.Coating = PackingPlateCoating
                    BackPackingPlate.Denotation = PackingPlateName
                    BackPackingPlate.Note = PackingPlateOthers
                    If PackingPlateCommodity <> "" Then BackPackingPlate.ItemNumber = PackingPlateCommodity
                    ResultObjects.Add(BackPackingPlate)
                    BackPackingPlateCreated = True
                End If
            End If
        End If

        ' The front cleat sits Cleat.Offset back along SystemCS X from BottomInto and is raised to
        ' the height that the slotted hole offset below also uses.
        point1.setFrom(BottomInto)
        vect.setFrom(SystemCS.XAxis)
        vect.Normalize()
        vect.Multiply(strutData.Cleat.Offset * (-1))
        point1.Add(vect)

        vect.setFrom(SystemCS.ZAxis)
        vect.Normalize()
        vect.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation)
        point1.Add(vect)

        vect.setFrom(SystemCS.ZAxis)
        vect.Normalize()
        vect.Multiply(strutData.Cleat.Lenght / 2)
        point1.Add(vect)

        ' vect still holds half the cleat length along Z, so multiplying it by -2 puts point2 a
        ' full Cleat.Lenght below point1, centring the cleat on the raised height.
        point2.setFrom(point1)
        vect.Multiply(-2)
        point2.Add(vect)

        cs.setFrom(csTmp)
        cs.RotateCSAroundZ(1.5707963267948966)
        ' m_StrutEndCleatRole holds the front cleat's role only until it is rebuilt for the back
        ' cleat further down.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#5" _
                & CStr(m_RailCount) & CStr(m_RowCount), eClassType.eClassBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        Dim StrutEndCleatInstance As StraightBeam = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName,
                                               strutData.Cleat.SectionName, m_StrutEndCleatRole, point1,
                                               point2, cs)
        StrutEndCleatInstance.refAxis = eProfRefAxis.SuperiorExternalAngularfAxis
        StrutEndCleatInstance.Material = StrutEndCleatMaterial
        StrutEndCleatInstance.Coating = StrutEndCleatCoating
        StrutEndCleatInstance.Denotation = StrutEndCleatName
        StrutEndCleatInstance.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then StrutEndCleatInstance.ItemNumber = StrutEndCleatCommodity

        ResultObjects.Add(StrutEndCleatInstance)

        Dim BoltFrontRail As Bolt
        Dim BoltsArray As AstObjectsArr = ThisJoint.CreateObjectsArray

        '*****************Bolts fixing strut end cleat***********************************************
        Dim HoleParameter1 As BoltHoleDefinition
        Dim boltPlane As DSCGEOMCOMLib.plane
        Dim EndCleatInstance As StraightBeam
        Dim cleatDepth As Double
        Dim Face1, Face2 As Boolean
        Dim Strut As StraightBeam
        Dim BeamShort As BeamShortening
        Dim ClipAssembled As Weld
        Dim AngularConnection As AstObjectsArr
        Dim OrigPoint As DSCGEOMCOMLib.Point3d

        ' A bolt is stored at this row and rail index when a previous call set its back bolt at
        ' m_RailCount + 1. In that case the existing bolt is reused and only this strut's cleat is
        ' added to it, so the rail web gets no second set of holes.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then
            cs.setFrom(csTmp)
            cs.RotateCSAroundX(1.5707963267948966)
            cs.Origin = BottomInto

            ' When the front plate exists, the bolt passes through plate, rail and cleat, and
            ' countersunk holes are cut.
            If FrontPackingPlateCreated Then
                BoltFrontRail = ThisJoint.CreateBoltInfinitMid(countersunkBoltRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, cs)
                BoltFrontRail.AssemblyLocation = eAssembleLocation.IJK
                BoltFrontRail.BoltSet = BoltsAssembly
                BoltFrontRail.SetHoleTolerance(2, True)
                BoltsArray.Add(FrontPackingPlate)
                BoltsArray.Add(frontRail)
                BoltsArray.Add(StrutEndCleatInstance)
                BoltFrontRail.Connect(BoltsArray, eAssembleLocation.IJK)
                Dim HoleParameter As BoltHoleDefinition
                HoleParameter = ThisJoint.CreateBoltHoleParameter
                HoleParameter.HoleType = eHoleType.eHoleSunkHexed
                HoleParameter.HoleTolerance = 2
                HoleParameter.HoleHeadDiameter = strutData.BoltDiameter * 2
                ' Worked example for a bolt diameter of 12: head diameter 24, sunk depth (24 - 12
                ' - 2) / 2 = 5.
                HoleParameter.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
                HoleParameter.HoleAlpha_e = 90
                BoltFrontRail.ChangeHole(frontRail, HoleParameter)
                HoleParameter.HoleType = eHoleType.eHoleRound
                ' In the plate the hole is round with a tolerance of 36 minus the diameter, so a
                ' diameter-12 bolt gets a tolerance of 24.
                HoleParameter.HoleTolerance = 36 - strutData.BoltDiameter
                BoltFrontRail.ChangeHole(FrontPackingPlate, HoleParameter)
            Else
                BoltFrontRail = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, cs)
                BoltFrontRail.AssemblyLocation = eAssembleLocation.IJK
                BoltFrontRail.BoltSet = BoltsAssembly
                BoltFrontRail.SetHoleTolerance(2, True)
                BoltsArray.Add(frontRail)
                BoltsArray.Add(StrutEndCleatInstance)
                BoltFrontRail.Connect(BoltsArray, eAssembleLocation.IJK)
            End If

            ResultObjects.Add(BoltFrontRail)
            ' The cache entry is filled only here and at the back bolt below. An eaves hanger
            ' never fills the entry for the next rail.
            m_StrutFixingBolts(m_RowCount, m_RailCount) = BoltFrontRail
        Else
            ' For a reused bolt, only the new cleat is connected; its existing hole settings on
            ' the rail and plate stay as they were.
            BoltFrontRail = m_StrutFixingBolts(m_RowCount, m_RailCount)
            BoltsArray.Add(StrutEndCleatInstance)
            BoltFrontRail.Connect(BoltsArray, eAssembleLocation.IJK)
        End If
        '*********************************************************************************************

        HoleParameter1 = ThisJoint.CreateBoltHoleParameter
        ' Each cleat gets a 25 long slotted hole along W, offset by the same height expression
        ' used to raise the front cleat.
        HoleParameter1.HoleType = eHoleType.eHoleSlotted
        HoleParameter1.HoleDirection = eAxisDirection.W
        HoleParameter1.HoleSlotLength = 25
        HoleParameter1.HoleTolerance = 2
        HoleParameter1.HoleOffset = RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation
        BoltFrontRail.ChangeHole(StrutEndCleatInstance, HoleParameter1)

        ' Repeating the row count gives the back cleat a role name distinct from the front
        ' cleat's, as with the back plate.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#5" _
                & CStr(m_RailCount) & CStr(m_RowCount) & CStr(m_RowCount), eClassType.eClassBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_StrutEndCleatRole)
        boltPlane = New planeClass
        ' The eaves end uses a dropped cleat measured from TopInto and the eaves brace hole
        ' layout, rather than a copy of the front cleat.
        If IsEavesHanger Then
            point.setFrom(TopInto)
            vect.setFrom(csTmp.ZAxis)
            vect.Normalize()
            vect.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
            point.Add(vect)

            vect.setFrom(csTmp.ZAxis)
            vect.Normalize()
            ' From the gauge line, the point is lowered by the flange hole distance plus half the
            ' hole pitch, then set back by the cleat offset.
            vect.Multiply(EavesBraceData.FlangeHoleDist + EavesBraceData.FlangeHolePitch / 2)
            vect.Multiply(-1)
            point.Add(vect)

            vect.setFrom(csTmp.XAxis)
            vect.Normalize()
            vect.Multiply(-strutData.Cleat.Offset)
            point.Add(vect)

            point1.setFrom(point)
            point2.setFrom(point)

            vect.setFrom(csTmp.ZAxis)
            vect.Normalize()
            ' The dropped cleat runs half a hole pitch plus 22 on each side of that centre, along
            ' the local Z axis.
            vect.Multiply(EavesBraceData.FlangeHolePitch / 2 + 22)
            point1.Add(vect)
            vect.Multiply(-1)
            point2.Add(vect)

            cs.setFrom(csTmp)
            cs.RotateCSAroundZ(3.1415926535897931)
            cs.RotateCSAroundX(-1.5707963267948966)

            EndCleatInstance = ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName,
                                                   strutData.DroppedCleatSectionName, m_StrutEndCleatRole, point2, point1, cs)

            EndCleatInstance.refAxis = eProfRefAxis.SuperiorExternalAngularfAxis
            EndCleatInstance.Material = StrutEndCleatMaterial
            EndCleatInstance.Coating = StrutEndCleatCoating
            EndCleatInstance.Denotation = StrutEndCleatName
            EndCleatInstance.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then EndCleatInstance.ItemNumber = StrutEndCleatCommodity

            ResultObjects.Add(EndCleatInstance)
            ' Stiffeners are added against this dropped cleat only in the eaves case.
            CreateTalvedexEavesStiffeners(csTmp, TopInto, EndCleatInstance, False)
        Else
            ' point1 and point2 still hold the front cleat's ends. Projecting them onto the plane
            ' through TopInto gives the back cleat the same height and offset at the back rail.
            boltPlane.CreateFromPointAndNormal(TopInto, csTmp.YAxis)
            point1.orthoProject(boltPlane)
            point2.orthoProject(boltPlane)

            cs.setFrom(csTmp)
            cs.RotateCSAroundZ(3.1415926535897931)
            cs.RotateCSAroundX(-1.5707963267948966)

            EndCleatInstance = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName,
                                                   strutData.Cleat.SectionName, m_StrutEndCleatRole, point2, point1, cs)

            EndCleatInstance.refAxis = eProfRefAxis.SuperiorExternalAngularfAxis
            EndCleatInstance.Material = StrutEndCleatMaterial
            EndCleatInstance.Coating = StrutEndCleatCoating
            EndCleatInstance.Denotation = StrutEndCleatName
            EndCleatInstance.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then EndCleatInstance.ItemNumber = StrutEndCleatCommodity

            ResultObjects.Add(EndCleatInstance)

            cs.setFrom(csTmp)
            cs.RotateCSAroundX(1.5707963267948966)
            cs.Origin = TopInto

            ' The back bolt is placed at TopInto and, unlike the front bolt, is never reused here;
            ' it is always newly created and stored for the next rail index.
            If BackPackingPlateCreated Then
                ' The extra half turn reverses the bolt direction so the countersunk head sits on
                ' the back plate side, mirroring the front bolt.
                cs.RotateCSAroundX(3.1415926535897931)
                BoltFrontRail = ThisJoint.CreateBoltInfinitMid(countersunkBoltRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, cs)
                BoltFrontRail.AssemblyLocation = eAssembleLocation.IJK
                BoltFrontRail.BoltSet = BoltsAssembly
                BoltFrontRail.SetHoleTolerance(2, True)
                ResultObjects.Add(BoltFrontRail)
                ' Storing under m_RailCount + 1 lets a later call for the next rail pair in the
                ' same row pick up this bolt as its front bolt.
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = BoltFrontRail
                BoltsArray = ThisJoint.CreateObjectsArray
                BoltsArray.Add(EndCleatInstance)
                BoltsArray.Add(backRail)
                BoltsArray.Add(BackPackingPlate)
                BoltFrontRail.Connect(BoltsArray, eAssembleLocation.IJK)
                Dim HoleParameter As BoltHoleDefinition
                HoleParameter = ThisJoint.CreateBoltHoleParameter
                HoleParameter.HoleType = eHoleType.eHoleSunkHexed
                HoleParameter.HoleTolerance = 2
                HoleParameter.HoleHeadDiameter = strutData.BoltDiameter * 2
                HoleParameter.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
                HoleParameter.HoleAlpha_e = 90
                BoltFrontRail.ChangeHole(backRail, HoleParameter)
                HoleParameter.HoleType = eHoleType.eHoleRound
                HoleParameter.HoleTolerance = 36 - strutData.BoltDiameter
                BoltFrontRail.ChangeHole(BackPackingPlate, HoleParameter)

            Else
                BoltFrontRail = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, cs)
                BoltFrontRail.AssemblyLocation = eAssembleLocation.IJK
                BoltFrontRail.BoltSet = BoltsAssembly
                BoltFrontRail.SetHoleTolerance(2, True)
                ResultObjects.Add(BoltFrontRail)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = BoltFrontRail
                BoltsArray = ThisJoint.CreateObjectsArray
                BoltsArray.Add(EndCleatInstance)
                BoltsArray.Add(backRail)
                BoltFrontRail.Connect(BoltsArray, eAssembleLocation.IJK)
            End If

            HoleParameter1 = ThisJoint.CreateBoltHoleParameter()
            HoleParameter1.HoleType = eHoleType.eHoleSlotted
            HoleParameter1.HoleDirection = eAxisDirection.W
            HoleParameter1.HoleSlotLength = 25
            HoleParameter1.HoleTolerance = 2
            HoleParameter1.HoleOffset = RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 - strutData.CSRotation
            BoltFrontRail.ChangeHole(EndCleatInstance, HoleParameter1)
        End If

        ' The strut start is set from the actual depth of the front cleat profile, measured back
        ' along the X axis from BottomInto.
        cleatDepth = StrutEndCleatInstance.getProfType.getGeometricalData(eProfCommonData.Depth_h)
        point1.setFrom(BottomInto)
        vect.setFrom(csTmp.XAxis)
        vect.Normalize()
        ' The double sign change moves the point by cleatDepth minus Cleat.Offset along local X.
        ' For example, with a depth of 50 and an offset of 30, that is 20 along +X.
        vect.Multiply(strutData.Cleat.Offset - cleatDepth)
        vect.Multiply(-1)
        point1.Add(vect)
        vect.setFrom(csTmp.ZAxis)
        vect.Normalize()
        vect.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
        point1.Add(vect)

        Face1 = False
        ' When the front flange check fails, the strut start is pushed through the front rail
        ' thickness, and Face1 records that the start shortening must measure from that face.
        If CheckRailFlange(csTmp, frontRail, TopInto, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) = False Then
            vect.setFrom(csTmp.YAxis)
            vect.Normalize()
            vect.Multiply(-frontThickness)
            point1.Add(vect)
            Face1 = True
        End If

        ' point2 is point1 carried along Y onto the back rail plane, so the strut is straight
        ' along the local Y axis.
        boltPlane.CreateFromPointAndNormal(TopInto, csTmp.YAxis)
        point2.setFrom(point1)
        point2.orthoProject(boltPlane)

        Face2 = True
        ' The eaves case never extends past the back member, so Face2 is always False there.
        If CheckRailFlange(csTmp, backRail, BottomInto, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3) = False AndAlso
            Not IsEavesHanger Then
            vect.setFrom(csTmp.YAxis)
            vect.Normalize()
            vect.Multiply(backThickness)
            point2.Add(vect)
        Else
            Face2 = False
        End If

        cs.setFrom(csTmp)
        cs.RotateCSAroundZ(1.5707963267948966)
        ' The strut is flagged as the main part, so it carries the assembly, lot and main part
        ' prefix.
        m_HCSRole = ConstructionHelpers.ConstructRole(HCSRoleName & "#8" _
                & CStr(m_RailCount) & CStr(m_RowCount), eClassType.eClassBeam, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_HCSRole)
        Strut = ThisJoint.CreateStraightBeam(strutData.ClassName,
                                      strutData.SectionName, m_HCSRole, point1, point2, cs)

        Strut.refAxis = eProfRefAxis.XAxis

        Strut.Material = HCSMaterial
        Strut.Coating = HCSCoating
        Strut.Denotation = HCSName
        Strut.Note = HCSOthers
        If HCSCommodity <> "" Then Strut.ItemNumber = HCSCommodity
        Strut.Assembly = LotOrPhase
        Strut.IsMainPart = True
        Strut.MainPartPrefix = HCSPrefix

        ResultObjects.Add(Strut)

        '*******************StruttiLaminatiSecondaria**********************************

        point.setFrom(point1)
        ' The start shortening plane lies inside point1 along +Y. It uses EndGap plus rail
        ' thickness when Face1 is set, otherwise strutData.Offset, and adds the plate thickness
        ' when a front plate exists. With EndGap 10, thickness 2 and a plate, the plane is 18 in.
        vect.setFrom(csTmp.YAxis)
        vect.Normalize()
        If Face1 Then
            If FrontPackingPlateCreated Then
                vect.Multiply(strutData.EndGap + frontThickness + PackingPlateThickness)
            Else
                vect.Multiply(strutData.EndGap + frontThickness)
            End If
        Else
            If FrontPackingPlateCreated Then
                vect.Multiply(strutData.Offset + PackingPlateThickness)
            Else
                vect.Multiply(strutData.Offset)
            End If
        End If
        point.Add(vect)

        boltPlane.CreateFromPointAndNormal(point, csTmp.YAxis) 'Direction
        BeamShort = Strut.addBeamShortening(eBeamEnd.startBeam, boltPlane)
        ResultObjects.Add(BeamShort)

        point.setFrom(point2)
        ' vect is reset to unit length along Y, and the negative amounts below place the end plane
        ' inside point2, towards the front rail.
        vect.Normalize()

        ' The back end mirrors the start, using backThickness, Face2 and the back plate flag.
        If Face2 Then
            If BackPackingPlateCreated Then
                vect.Multiply(-strutData.EndGap - backThickness - PackingPlateThickness)
            Else
                vect.Multiply(-strutData.EndGap - backThickness)
            End If
        Else
            If BackPackingPlateCreated Then
                vect.Multiply(-strutData.Offset - PackingPlateThickness)
            Else
                vect.Multiply(-strutData.Offset)
            End If
        End If
        point.Add(vect)

        boltPlane.CreateFromPointAndNormal(point, csTmp.YAxis) 'Direction
        BeamShort = Strut.addBeamShortening(eBeamEnd.EndBeam, boltPlane)
        ResultObjects.Add(BeamShort)

        ' The weld origin is the end shortening point, and the weld joins the front cleat, the
        ' strut and the back end cleat in one connection.
        OrigPoint = New DSCGEOMCOMLib.Point3d
        OrigPoint.setFrom(point)
        AngularConnection = ThisJoint.CreateObjectsArray()
        AngularConnection.Add(StrutEndCleatInstance)
        AngularConnection.Add(Strut)
        AngularConnection.Add(EndCleatInstance)
        cs.setFrom(csTmp)
        cs.Origin = OrigPoint
        ClipAssembled = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize,
                                                 OrigPoint, cs)
        ClipAssembled.AssemblyLocation = eAssembleLocation.KIJP
        ' Both seams are given the same LowerWeldDistanceFromUpper value.
        ClipAssembled.ChangeSeamType(eWeldSeam.SeamA, UpperWeldType, UpperWeldSurfaceShape,
                                          UpperWeldPreparation, UpperWeldSize,
                                          LowerWeldDistanceFromUpper)
        ClipAssembled.ChangeSeamType(eWeldSeam.SeamB, LowerWeldType, LowerWeldSurfaceShape,
                                          LowerWeldPreparation, LowerWeldSize,
                                          LowerWeldDistanceFromUpper)
        ClipAssembled.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        ClipAssembled.Connect(AngularConnection, eAssembleLocation.KIJP)
        ResultObjects.Add(ClipAssembled)
    End Sub
#End Region

End Class
