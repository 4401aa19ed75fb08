' Builds one Talvedex strut run, as part of TalvedexSideRailAntiSag, between two neighbouring side
' rails, or between the top side rail and the eaves beam when IsEavesHanger is set. The joint CS
' is moved along X by the setting-out distance. A Y-direction axis is then intersected with the
' left rail and, from that hit, with the right rail, giving the two flange points that every later
' part is measured from. Optional packing plates, a left end cleat, a right end cleat (a dropped
' cleat plus stiffeners for the eaves case), the fixing bolts, the strut with two end shortenings
' and one weld are created and added to ResultObjects. State shared across calls lives in
' m_RailCount, m_RowCount, SideRailFlushWeb and m_StrutFixingBolts, where a right-hand bolt stored
' under the next rail index is only reused when a later call in the same row runs with that index.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports System.Math
Imports System.Runtime.InteropServices

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' settingOut is the distance along the system X axis at which the strut is placed, and
    ''' strutData supplies the cleat, bolt, section and gap sizes. With IsEavesHanger the right
    ''' support is EavesBeam and the right end uses a dropped cleat instead of a bolted cleat.
    ''' CancelRuleException is thrown before any part is created if either support is not hit.
    ''' </summary>
    Private Sub CreateTalvedexPJR(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False)
        ' Used both to shift the bolt line clear of a packing plate and to lengthen the strut
        ' shortenings by the plate's thickness.
        Const PackingPlateThickness As Double = 6 'MM
        ' _wcs keeps the axes of SystemCS and only gets a new origin, so the later mixing of
        ' SystemCS and _wcs axes always points the same way.
        Dim _wcs As New CS3d
        _wcs.setFrom(Me.SystemCS)
        Dim _vector As New Vector3d
        Dim _point As New Point3d
        _vector.setFrom(_wcs.XAxis)
        _vector.Normalize()
        _vector.Multiply(settingOut)
        _point.setFrom(_wcs.Origin)
        _point.Add(_vector)
        ' The new origin is the SystemCS origin plus settingOut along X; for example, settingOut
        ' 1500 places this strut 1500 along the joint's X.
        _wcs.Origin = _point

        Dim _origin As New Point3d
        Dim _corrFlange As New Point3d
        If IsEavesHanger Then
            _origin.Create(0, 999999, Me.RailData.GaugeLine1 + Me.RailData.GaugeLine2)
        Else
            ' Start height in local Z: with GaugeLine1 40 and GaugeLine2 60 this is 70 for a
            ' normal strut and 100 for an eaves hanger, which is brought back down by 30 after the
            ' intersections.
            _origin.Create(0, 999999, Me.RailData.GaugeLine1 + Me.RailData.GaugeLine2 / 2) 'half gauge line 2
        End If
        ' The local point is transformed by the working CS matrix, so the axis passes through the
        ' joint's own position.
        _origin.TransformBy(_wcs.Matrix3d)
        Dim _axisVertical As New Axis(_wcs.YAxis, _origin)

        Dim _checkCSRail1 As StraightBeam
        Dim _checkRail2 As StraightBeam
        If IsEavesHanger Then
            _checkCSRail1 = SideRails.Item(SideRails.Count - 1)
            _checkRail2 = EavesBeam
        Else
            ' m_RailCount + 1 must be a valid index into SideRails, so m_RailCount has to stay
            ' below SideRails.Count - 1.
            _checkCSRail1 = SideRails.Item(m_RailCount) 'check the rail to intersect
            _checkRail2 = SideRails.Item(m_RailCount + 1) 'check the rail to intersect
        End If

        ' Thicknesses are read once here and used later to offset the strut ends and to size the
        ' shortenings.
        Dim _railLeftThickness As Double = GetRailThickness(_checkCSRail1, Me.ManufacturerName)
        Dim _railRightThickness As Double = GetRailThickness(_checkRail2, Me.ManufacturerName)

        'intersect with left rail flange lower part
        Dim _newExtreme As New Point3d
        ' The hit on the left rail replaces _origin, and the second axis starts from that hit, so
        ' _corrFlange lies on the same Y line at the same height.
        If Not _axisVertical.IntersectWithBeam(_checkCSRail1, _newExtreme, eBodyContext.kNormal, True, False) Then
            ' No part has been created yet at this point, so cancelling leaves nothing half built
            ' from this call.
            Throw New CancelRuleException
        End If
        _origin.setFrom(_newExtreme)


        'intersect with right rail flange lower part
        If Not (New Axis(_wcs.YAxis, _origin)).IntersectWithBeam(_checkRail2, _newExtreme, eBodyContext.kNormal, True, False) Then
            Throw New CancelRuleException
        End If
        _corrFlange.setFrom(_newExtreme)
        If IsEavesHanger Then 'for eaves hanger height of ridge cleat is always equal to half of gauge line.
            _vector.setFrom(_wcs.ZAxis)
            _vector.Normalize()
            ' Both flange points drop by half of GaugeLine2 (30 for GaugeLine2 60). This leaves
            ' them at GaugeLine1 + GaugeLine2 / 2, the same height a normal strut starts from.
            _vector.Multiply((Me.RailData.GaugeLine2 / -2))
            _origin.Add(_vector)
            _corrFlange.Add(_vector)
        End If
        Dim _newPtRails As New Point3d
        Dim _newPtRails2 As New Point3d

        Dim _cs As New CS3d 'z is vertical, y to the right
        Dim _hasLeftPackingPlate As Boolean = False
        Dim _hasRightPackingPlate As Boolean = False
        ' This role is used only for the countersunk bolts through packing plates; plain bolts use
        ' m_BoltsRole.
        Dim _pJRBoltRole As Role = ConstructionHelpers.ConstructRole("Bolt#99", eClassType.Bolt, False)
        EnableBoltAttributes(_pJRBoltRole)
        Dim _leftPackingPlate As StraightBeam = Nothing
        ' A left packing plate is only considered on the first rail pair of a C-section run, and
        ' only while SideRailFlushWeb still includes the bottom side.
        If m_RailCount = 0 AndAlso IsCSection Then 'Place packing plate
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                ' When CheckRailFlange returns True no plate is made, and SideRailFlushWeb is
                ' narrowed instead ("Both" to "Top", "Bottom" to "None"). Because this property
                ' outlives the call, later calls no longer ask for a bottom plate.
                If CheckRailFlange(_wcs, _checkCSRail1, _corrFlange, (Me.RailData.Height - (Me.RailData.GaugeLine1 + Me.RailData.GaugeLine2 / 2)), 3) Then
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Top"
                    ElseIf SideRailFlushWeb = "Bottom" Then
                        SideRailFlushWeb = "None"
                    End If
                Else
                    _vector.setFrom(_wcs.YAxis)
                    _vector.Normalize()
                    _vector.Multiply(PackingPlateThickness)
                    ' _origin itself is moved by the plate thickness. Everything placed later from
                    ' _origin (the left end cleat, the left bolt and the strut start) therefore
                    ' sits 6 further along Y, on the far face of the plate.
                    _origin.Add(_vector)
                    _newPtRails.setFrom(_origin) 'first corner plate
                    _newPtRails2.setFrom(_origin) 'second corner plate
                    _vector.setFrom(SystemCS.ZAxis)
                    _vector.Normalize()
                    ' The plate runs along Z centred on the bolt line, extending half of
                    ' GaugeLine2 + 60 each way; GaugeLine2 60 gives ends at +60 and -60, so the
                    ' plate is 120 long.
                    _vector.Multiply(((Me.RailData.GaugeLine2 + 60) / 2))
                    _newPtRails.Add(_vector)
                    _vector.Multiply(-1)
                    _newPtRails2.Add(_vector)
                    _vector.setFrom(_wcs.YAxis)
                    _vector.Normalize()
                    ' Both ends are pulled back half a thickness, so the plate's axis lies midway
                    ' between the flange face and the shifted _origin.
                    _vector.Multiply(-PackingPlateThickness / 2)
                    _newPtRails.Add(_vector)
                    _newPtRails2.Add(_vector)
                    _cs.setFrom(_wcs)
                    _cs.RotateCSAroundY(PI / 2)
                    _cs.RotateCSAroundX(PI / 2)

                    ' The role name concatenates digits, so rail 0, row 3 gives "#1003". The right
                    ' plate below appends m_RowCount again, so the two plates on a two-rail run
                    ' get different names.
                    m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#" & 10 & m_RailCount & m_RowCount, eClassType.StraightBeam, False)
                    EnableBeamAttributes(m_PackingPlateRole)
                    _leftPackingPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_PackingPlateRole, _newPtRails, _newPtRails2, _cs)
                    _leftPackingPlate.Material = PackingPlateMaterial
                    _leftPackingPlate.Coating = PackingPlateCoating
                    _leftPackingPlate.Denotation = PackingPlateName
                    _leftPackingPlate.Note = PackingPlateOthers
                    If PackingPlateCommodity <> "" Then _leftPackingPlate.ItemNumber = PackingPlateCommodity
                    ResultObjects.Add(_leftPackingPlate)
                    _hasLeftPackingPlate = True
                End If
            End If
        End If

        Dim _rightPackingPlate As StraightBeam = Nothing
        ' The right plate is only considered on the last rail pair (index NumberOfRails - 2); on a
        ' two-rail run this is the same call that may make the left plate.
        If m_RailCount = NumberOfRails - 2 AndAlso IsCSection Then 'Place packing plate
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                ' For an eaves beam carrying an eaves hanger strut, no right plate is made and the
                ' flush setting is narrowed just as if the flange check had passed.
                If (IsEavesBeam AndAlso EavesHangerStrut) OrElse CheckRailFlange(_wcs, _checkRail2, _origin, (Me.RailData.Height - (Me.RailData.GaugeLine1 + Me.RailData.GaugeLine2 / 2)), 3) Then
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Bottom"
                    ElseIf SideRailFlushWeb = "Top" Then
                        SideRailFlushWeb = "None"
                    End If
                Else
                    _vector.setFrom(_wcs.YAxis)
                    _vector.Normalize()
                    _vector.Multiply(-PackingPlateThickness)
                    ' Mirrors the left case: _corrFlange moves 6 in -Y, so the right cleat, right
                    ' bolt and strut end shift onto the far face of the right plate.
                    _corrFlange.Add(_vector)

                    _newPtRails.setFrom(_corrFlange) 'first corner plate
                    _newPtRails2.setFrom(_corrFlange) 'second corner plate
                    _vector.setFrom(SystemCS.ZAxis)
                    _vector.Normalize()
                    _vector.Multiply(((Me.RailData.GaugeLine2 + 60) / 2))
                    _newPtRails.Add(_vector)
                    _vector.Multiply(-1)
                    _newPtRails2.Add(_vector)
                    _vector.setFrom(_wcs.YAxis)
                    _vector.Normalize()
                    ' Here the half thickness goes +Y, pulling the plate axis back toward the
                    ' flange, opposite to the left plate.
                    _vector.Multiply(PackingPlateThickness / 2)
                    _newPtRails.Add(_vector)
                    _newPtRails2.Add(_vector)

                    _cs.setFrom(_wcs)
                    _cs.RotateCSAroundY(PI / 2)
                    _cs.RotateCSAroundX(PI / 2)
                    m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#" & 10 & m_RailCount & m_RowCount & m_RowCount, eClassType.StraightBeam, False)
                    EnableBeamAttributes(m_PackingPlateRole)
                    _rightPackingPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_PackingPlateRole, _newPtRails, _newPtRails2, _cs)
                    _rightPackingPlate.Material = PackingPlateMaterial
                    _rightPackingPlate.Coating = PackingPlateCoating
                    _rightPackingPlate.Denotation = PackingPlateName
                    _rightPackingPlate.Note = PackingPlateOthers
                    If PackingPlateCommodity <> "" Then _rightPackingPlate.ItemNumber = PackingPlateCommodity
                    ResultObjects.Add(_rightPackingPlate)
                    _hasRightPackingPlate = True
                End If
            End If
        End If

        'Now place strut end cleat
        _newPtRails.setFrom(_origin)
        ' Left end cleat: start from _origin, step back by the cleat Offset along X, up by Height
        ' - GaugeLine1 - GaugeLine2 - CSRotation, then up half the cleat length to reach its top
        ' end.
        _vector.setFrom(SystemCS.XAxis)
        _vector.Normalize()
        _vector.Multiply(strutData.Cleat.Offset * -1)
        _newPtRails.Add(_vector)
        _vector.setFrom(SystemCS.ZAxis)
        _vector.Normalize()
        _vector.Multiply(Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 - strutData.CSRotation)
        _newPtRails.Add(_vector)
        _vector.setFrom(SystemCS.ZAxis)
        _vector.Normalize()
        _vector.Multiply(strutData.Cleat.Lenght / 2)
        _newPtRails.Add(_vector)

        _newPtRails2.setFrom(_newPtRails) '  first point corner plate
        ' _vector still holds half the length upward, so scaling it by -2 gives the full length
        ' downward; with Lenght 100 the cleat runs from +50 to -50 about its centre.
        _vector.Multiply(-2) '  second corner plate

        _newPtRails2.Add(_vector)

        _cs.setFrom(_wcs)
        _cs.RotateCSAroundZ(PI / 2)
        ' The cleat role name is "#5" plus rail and row digits; the right cleat's role below
        ' appends m_RailCount again to stay distinct.
        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#" & 5 & m_RailCount & m_RowCount, eClassType.StraightBeam, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        Dim _endCleat As StraightBeam = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, _newPtRails, _newPtRails2, _cs)
        _endCleat.refAxis = eProfRefAxis.PROF_RefAxis_Z
        _endCleat.Material = StrutEndCleatMaterial
        _endCleat.Coating = StrutEndCleatCoating
        _endCleat.Denotation = StrutEndCleatName
        _endCleat.Note = StrutEndCleatOthers
        If (StrutEndCleatCommodity <> "") Then _endCleat.ItemNumber = StrutEndCleatCommodity
        ResultObjects.Add(_endCleat)

        Dim _joinBolt As Bolt
        Dim _assemblyObj As AstObjectsArr = ThisJoint.CreateObjectsArray
        ' A bolt already stored at this row and rail was made by an earlier call. In that case no
        ' new bolt is made, and only the new left cleat is connected to the existing one.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then
            _cs.setFrom(_wcs)
            _cs.RotateCSAroundX(PI / 2)

            ' The bolt CS is centred on _origin, which already includes any packing-plate shift.
            _cs.Origin = _origin
            If _hasLeftPackingPlate Then
                ' With a left plate, one countersunk bolt joins plate, rail and cleat, and its
                ' holes are then reworked part by part.
                _joinBolt = ThisJoint.CreateBoltInfinitMid(_pJRBoltRole, BoltsGrade, "CSK", 0, Me.RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, _cs) 'safety is 1
                _joinBolt.AssemblyLocation = eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT
                _joinBolt.BoltSet = BoltsAssembly
                _joinBolt.SetHoleTolerance(2, True)
                _assemblyObj.Add(_leftPackingPlate)
                _assemblyObj.Add(_checkCSRail1)
                _assemblyObj.Add(_endCleat)
                _joinBolt.Connect(_assemblyObj, eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT)

                Dim _boltHole As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
                _boltHole.HoleType = eHoleType.COUNTER_SUNK_ROUND_HOLE
                _boltHole.HoleTolerance = 2
                _boltHole.HoleHeadDiameter = strutData.BoltDiameter * 2
                ' Head diameter is 2d and the sunk depth works out to (d - 2) / 2; for example, a
                ' 12 bolt gives head 24 and depth 5.
                _boltHole.HoleSunkDepth = ((strutData.BoltDiameter * 2) - strutData.BoltDiameter - 2) / 2
                _boltHole.HoleAlpha_e = 90
                _joinBolt.ChangeHole(_checkCSRail1, _boltHole)
                _boltHole.HoleType = eHoleType.ROUND_HOLE
                ' The plate hole tolerance is 36 minus the bolt diameter, for example 24 for a 12
                ' bolt.
                _boltHole.HoleTolerance = (36) - strutData.BoltDiameter
                _joinBolt.ChangeHole(_leftPackingPlate, _boltHole)
            Else
                _joinBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, Me.RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, _cs) 'safety is 1
                _joinBolt.AssemblyLocation = eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT
                _joinBolt.BoltSet = BoltsAssembly
                _joinBolt.SetHoleTolerance(2, True)
                _assemblyObj.Add(_checkCSRail1)
                _assemblyObj.Add(_endCleat)
                _joinBolt.Connect(_assemblyObj, eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT)
            End If
            ResultObjects.Add(_joinBolt)
            ' Remembered under this row and rail, so a later call on the same index reuses it
            ' instead of making a second bolt.
            m_StrutFixingBolts(m_RowCount, m_RailCount) = _joinBolt
        Else
            _joinBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            _assemblyObj.Add(_endCleat)
            _joinBolt.Connect(_assemblyObj, eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT)
        End If
        ' Whether the bolt is new or reused, its hole in the left cleat becomes a slot along Z, 25
        ' long.
        Dim _holeDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
        _holeDef.HoleType = eHoleType.ROUND_SLOT_HOLE
        _holeDef.HoleDirection = eAxisDirection.Z_Axis
        _holeDef.HoleSlotLength = 25 '2 for link max as they stick out
        _holeDef.HoleTolerance = 2
        ' Same value as the Z step used above to place the cleat centre.
        _holeDef.HoleOffset = Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 - strutData.CSRotation
        _joinBolt.ChangeHole(_endCleat, _holeDef)


        m_StrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#" & 5 & m_RailCount & m_RowCount & m_RailCount, eClassType.StraightBeam, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        Dim _plane As New plane
        Dim _strutEndCleat As StraightBeam
        ' Eaves hanger: the right end is built from the dropped-cleat section instead of the
        ' normal cleat, and no right bolt is created or stored in m_StrutFixingBolts.
        If IsEavesHanger Then
            _point.setFrom(_corrFlange)
            _vector.setFrom(_wcs.ZAxis)
            _vector.Normalize()
            ' The point goes up from _corrFlange by Height - GaugeLine1 - GaugeLine2 / 2, down by
            ' FlangeHoleDist + FlangeHolePitch / 2, then back along X by the cleat Offset.
            _vector.Multiply(Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 / 2)
            _point.Add(_vector)
            _vector.setFrom(_wcs.ZAxis)
            _vector.Normalize()
            _vector.Multiply(Me.EavesBraceData.FlangeHoleDist + Me.EavesBraceData.FlangeHolePitch / 2)
            _vector.Multiply(-1)
            _point.Add(_vector)
            _vector.setFrom(_wcs.XAxis)
            _vector.Normalize()
            _vector.Multiply(-strutData.Cleat.Offset)
            _point.Add(_vector)
            _newPtRails.setFrom(_point)
            _newPtRails2.setFrom(_point)
            _vector.setFrom(_wcs.ZAxis)
            _vector.Normalize()
            ' The cleat spans FlangeHolePitch / 2 + 22 on each side of that point; pitch 50 gives
            ' ±47, so the cleat is 94 long.
            _vector.Multiply((Me.EavesBraceData.FlangeHolePitch / 2) + 22)
            _newPtRails.Add(_vector)
            _vector.Multiply(-1)
            _newPtRails2.Add(_vector)
            _cs.setFrom(_wcs)
            _cs.RotateCSAroundZ(PI)
            _cs.RotateCSAroundX(-PI / 2)
            ' Start and end are passed in reverse order, with the CS turned half a turn about Z
            ' and a quarter turn back about X.
            _strutEndCleat = ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName, strutData.DroppedCleatSectionName, m_StrutEndCleatRole, _newPtRails2, _newPtRails, _cs)
            _strutEndCleat.refAxis = eProfRefAxis.PROF_RefAxis_Z
            _strutEndCleat.Material = StrutEndCleatMaterial
            _strutEndCleat.Coating = StrutEndCleatCoating
            _strutEndCleat.Denotation = StrutEndCleatName
            _strutEndCleat.Note = StrutEndCleatOthers
            If (StrutEndCleatCommodity <> "") Then _strutEndCleat.ItemNumber = StrutEndCleatCommodity
            ResultObjects.Add(_strutEndCleat)
            CreateTalvedexEavesStiffeners(_wcs, _corrFlange, _strutEndCleat, False)
        Else
            ' _newPtRails and _newPtRails2 still hold the left cleat's two ends. Projecting them
            ' onto the Y-normal plane through _corrFlange copies the left cleat across to the
            ' right flange at the same X and Z.
            _plane.CreateFromPointAndNormal(_corrFlange, _wcs.YAxis)
            _newPtRails.orthoProject(_plane)
            _newPtRails2.orthoProject(_plane)


            _cs.setFrom(_wcs)
            _cs.RotateCSAroundZ(PI)
            _cs.RotateCSAroundX(-PI / 2)
            _strutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, _newPtRails2, _newPtRails, _cs)
            _strutEndCleat.refAxis = eProfRefAxis.PROF_RefAxis_Z
            _strutEndCleat.Material = StrutEndCleatMaterial
            _strutEndCleat.Coating = StrutEndCleatCoating
            _strutEndCleat.Denotation = StrutEndCleatName
            _strutEndCleat.Note = StrutEndCleatOthers
            If (StrutEndCleatCommodity <> "") Then _strutEndCleat.ItemNumber = StrutEndCleatCommodity
            ResultObjects.Add(_strutEndCleat)

            _cs.setFrom(_wcs)
            _cs.RotateCSAroundX(PI / 2)

            _cs.Origin = _corrFlange
            If _hasRightPackingPlate Then
                ' The extra half turn about X reverses the bolt direction relative to the left
                ' countersunk bolt.
                _cs.RotateCSAroundX(PI)
                _joinBolt = ThisJoint.CreateBoltInfinitMid(_pJRBoltRole, BoltsGrade, "CSK", 0, Me.RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, _cs) 'safety is 1
                _joinBolt.AssemblyLocation = eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT
                _joinBolt.BoltSet = BoltsAssembly
                _joinBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(_joinBolt)
                ' Stored under the next rail index, which is where the following rail pair's call
                ' looks at its left end, so both struts share this bolt.
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = _joinBolt
                _assemblyObj = ThisJoint.CreateObjectsArray
                _assemblyObj.Add(_strutEndCleat)

                _assemblyObj.Add(_checkRail2)
                _assemblyObj.Add(_rightPackingPlate)
                _joinBolt.Connect(_assemblyObj, eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT)

                Dim _boltHole As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
                _boltHole.HoleType = eHoleType.COUNTER_SUNK_ROUND_HOLE
                _boltHole.HoleTolerance = 2
                _boltHole.HoleHeadDiameter = strutData.BoltDiameter * 2
                _boltHole.HoleSunkDepth = ((strutData.BoltDiameter * 2) - strutData.BoltDiameter - 2) / 2
                _boltHole.HoleAlpha_e = 90
                _joinBolt.ChangeHole(_checkRail2, _boltHole)
                _boltHole.HoleType = eHoleType.ROUND_HOLE
                _boltHole.HoleTolerance = (36) - strutData.BoltDiameter
                _joinBolt.ChangeHole(_rightPackingPlate, _boltHole)
            Else
                _joinBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, Me.RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, _cs) 'safety is 1
                _joinBolt.AssemblyLocation = eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT
                _joinBolt.BoltSet = BoltsAssembly
                _joinBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(_joinBolt)
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = _joinBolt
                _assemblyObj = ThisJoint.CreateObjectsArray
                _assemblyObj.Add(_strutEndCleat)
                _assemblyObj.Add(_checkRail2)
                _joinBolt.Connect(_assemblyObj, eAssembleLocation.ASSEMBLE_LOCATION_DEFAULT)
            End If

            Dim _holeDef2 As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
            _holeDef2.HoleType = eHoleType.ROUND_SLOT_HOLE
            _holeDef2.HoleDirection = eAxisDirection.Z_Axis

            _holeDef2.HoleSlotLength = 25 '2 for link max as they stick out
            _holeDef2.HoleTolerance = 2
            _holeDef2.HoleOffset = Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 - strutData.CSRotation
            _joinBolt.ChangeHole(_strutEndCleat, _holeDef2)
        End If
        ' The profile height of the left cleat, read back from the created part, sets how far the
        ' strut starts from the cleat.
        Dim _heightStrutEndCleat As Double = _endCleat.getProfType.getGeometricalData(eProfCommonData.PROF_H)
        'Now place strut
        _newPtRails.setFrom(_origin)
        _vector.setFrom(_wcs.XAxis)
        _vector.Normalize()
        ' The strut start moves back along X by Offset minus that height; Offset 50 and height 40
        ' put it 10 back from _origin.
        _vector.Multiply(strutData.Cleat.Offset - _heightStrutEndCleat)
        _vector.Multiply(-1)
        _newPtRails.Add(_vector)
        _vector.setFrom(_wcs.ZAxis)
        _vector.Normalize()
        ' Raised to Height - GaugeLine1 - GaugeLine2 / 2 above the left flange point.
        _vector.Multiply(Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 / 2)
        _newPtRails.Add(_vector)
        Dim _isLeftRailFlangeOK As Boolean = False
        ' The flange check here uses that height less 3. A False result moves the strut start by
        ' the left rail thickness in -Y and marks the left end for a thickness-based shortening.
        If CheckRailFlange(_wcs, _checkCSRail1, _corrFlange, (Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 / 2 - 3), 3) = False Then
            _vector.setFrom(_wcs.YAxis)
            _vector.Normalize()
            _vector.multiply(-_railLeftThickness)
            _newPtRails.Add(_vector)
            _isLeftRailFlangeOK = True
        End If
        _plane.CreateFromPointAndNormal(_corrFlange, _wcs.YAxis)
        ' The end point is the start projected onto the right flange plane, so the strut runs
        ' straight along Y.
        _newPtRails2.setFrom(_newPtRails)
        _newPtRails2.orthoProject(_plane)
        Dim _isRightRailFlangeOK As Boolean = True
        ' Same check for the right rail, except that an eaves hanger never takes the thickness
        ' step and always gets the Offset-based shortening.
        If Not CheckRailFlange(_wcs, _checkRail2, _origin, (Me.RailData.Height - Me.RailData.GaugeLine1 - Me.RailData.GaugeLine2 / 2 - 3), 3) AndAlso Not IsEavesHanger Then
            _vector.setFrom(_wcs.YAxis)
            _vector.Normalize()
            _vector.multiply(_railRightThickness)
            _newPtRails2.Add(_vector)
        Else
            _isRightRailFlangeOK = False
        End If

        _cs.setFrom(_wcs)
        _cs.RotateCSAroundZ(PI / 2)

        m_HCSRole = ConstructionHelpers.ConstructRole(PJRRoleName & "#" & 8 & m_RailCount & m_RowCount, eClassType.StraightBeam, False)
        EnableBeamAttributes(m_HCSRole)
        Dim _strut As StraightBeam = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_HCSRole, _newPtRails, _newPtRails2, _cs)
        _strut.refAxis = eProfRefAxis.PROF_RefAxis_Standard
        _strut.Material = PJRMaterial
        _strut.Coating = PJRCoating
        _strut.Denotation = PJRName
        _strut.Note = PJROthers
        If (PJRCommodity <> "") Then _strut.ItemNumber = PJRCommodity
        _strut.Assembly = LotOrPhase
        _strut.IsMainPart = True
        _strut.MainPartPrefix = PJRPrefix

        ResultObjects.Add(_strut)
        'Create shortening plane according to flange panels
        _point.setFrom(_newPtRails)
        _vector.setFrom(_wcs.YAxis)
        _vector.Normalize()
        If _isLeftRailFlangeOK Then
            If _hasLeftPackingPlate Then
                _vector.Multiply((strutData.EndGap + _railLeftThickness + PackingPlateThickness))
            Else
                _vector.Multiply((strutData.EndGap + _railLeftThickness))
            End If
        Else
            If _hasLeftPackingPlate Then
                _vector.Multiply((strutData.Offset + PackingPlateThickness))
            Else
                _vector.Multiply((strutData.Offset))
            End If
        End If
        _point.Add(_vector)

        _plane.CreateFromPointAndNormal(_point, _wcs.YAxis)
        Dim _beamShortening As BeamShortening = _strut.addBeamShortening(eBeamEnd.BEAM_END_FLANGE, _plane)
        ResultObjects.Add(_beamShortening)

        _point.setFrom(_newPtRails2)
        ' _vector still carries the left shortening's scaled Y direction, so normalising restores
        ' unit +Y before the negative lengths point it back along the strut.
        _vector.Normalize()
        If _isRightRailFlangeOK Then
            If _hasRightPackingPlate Then
                _vector.Multiply((-strutData.EndGap - _railRightThickness - PackingPlateThickness))
            Else
                _vector.Multiply((-strutData.EndGap - _railRightThickness))
            End If
        Else
            If _hasRightPackingPlate Then
                _vector.Multiply((-strutData.Offset - PackingPlateThickness))
            Else
                _vector.Multiply((-strutData.Offset))
            End If
        End If
        _point.Add(_vector)
        _plane.CreateFromPointAndNormal(_point, _wcs.YAxis)

        _beamShortening = _strut.addBeamShortening(eBeamEnd.BEAM_END_NORMAL, _plane)
        ResultObjects.Add(_beamShortening)

        Dim _pointWeldStrut As New Point3d
        ' The weld is placed at the right shortening point, the strut's far end.
        _pointWeldStrut.setFrom(_point)

        ' One weld joins the left cleat, the strut and the right cleat.
        Dim _assemblyObjWeld As AstObjectsArr = ThisJoint.CreateObjectsArray
        _assemblyObjWeld.Add(_endCleat)
        _assemblyObjWeld.Add(_strut)
        _assemblyObjWeld.Add(_strutEndCleat)

        _cs.setFrom(_wcs)
        _cs.Origin = _pointWeldStrut
        Dim _weld1 As Weld = ThisJoint.CreateWeld(m_WeldsRole, CType(UpperWeldType, eWeldType), UpperWeldSize, _pointWeldStrut, _cs)
        _weld1.AssemblyLocation = eAssembleLocation.ASSEMBLE_LOCATION_MATERIAL_FLANGE_1

        ' Seam types, surfaces and preparations come from properties converted with CType, so
        ' those properties must hold values valid for their enums.
        _weld1.ChangeSeamType(eWeldSeam.WELD_SEAM1, CType(UpperWeldType, eWeldType), CType(UpperWeldSurfaceShape, eWeldSurface), CType(UpperWeldPreparation, eWeldSeamExecType), UpperWeldSize, LowerWeldDistanceFromUpper)
        _weld1.ChangeSeamType(eWeldSeam.WELD_SEAM2, CType(LowerWeldType, eWeldType), CType(LowerWeldSurfaceShape, eWeldSurface), CType(LowerWeldPreparation, eWeldSeamExecType), LowerWeldSize, LowerWeldDistanceFromUpper)
        _weld1.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        _weld1.Connect(_assemblyObjWeld, eAssembleLocation.ASSEMBLE_LOCATION_MATERIAL_FLANGE_1)
        ResultObjects.Add(_weld1)
    End Sub

End Class
