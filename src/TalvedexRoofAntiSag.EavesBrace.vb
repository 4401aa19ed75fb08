' Builds the brace connection between an eaves (or ridge) beam and the first (or last) purlin for
' the TalvedexRoofAntiSag joint. It places a bolted cleat on the beam web, with an optional
' packing plate and countersunk holes, or reuses a cleat passed in. It then adds a brace from that
' fixing face to the purlin web, a cleat on the purlin held by a new or already existing strut
' fixing bolt, and a site weld joining brace and cleats. A single local frame, eaveBraceCS, is
' derived first, and scratch points and vectors are then reused from step to step, so each step
' reads values the previous one left behind. Every created part, bolt, shortening and weld goes
' into ResultObjects. A missed ray intersection, or an existing cleat without a web bolt, throws
' CancelRuleException.
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary
Imports System.Runtime.InteropServices
Imports DSCODBCCOMLib
Imports System.Math
Imports DSCGEOMCOMLib
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary.GeneralHelpers
Imports DSCPROFILESACCESSCOMLib

Partial Public Class TalvedexRoofAntiSag
    Inherits RoofAntiSagBase1

#Region " Private Methods "

    ''' <summary>
    ''' Call to create the eaves brace connecting between the joint and the structure
    ''' </summary>
    Private Sub CreateTalvedexEavesBrace(ByVal SettingOut As Double, ByRef eBrace As EavesBrace, Optional ByVal IsRidge As Boolean = False, Optional ByVal IsHotRolled As Boolean = False, Optional ByVal existingCleat As StraightBeam = Nothing, Optional ByVal clipType As String = "")

        ' note axis is into the joint
        Dim verticalBeam As StraightBeam
        ' Picking the ridge beam here also steers every later use of verticalBeam: the base frame,
        ' the hot-rolled web ray, the bolt assembly and the countersunk hole.
        If IsRidge = True Then
            verticalBeam = RidgeEavesBeam
        Else
            verticalBeam = EavesBeam
        End If

        ' These two flags pick one of three paths. With no cleat passed in, a new cleat is made.
        ' With a parallel existing cleat, its web bolt and width are reused under a new cleat.
        ' With a non-parallel existing cleat, that cleat itself becomes EavesBraceCleat.
        Dim IsExistingCleatAvailable As Boolean = False
        Dim CleatNotParallel As Boolean = False

        ' At this point the copy only serves the parallel test below; it is reset from eaveBraceCS
        ' before any part or bolt is placed with it.
        Dim EavesBraceCleatCS As CS3d = New CS3d()
        EavesBraceCleatCS.setFrom(verticalBeam.getSysCSStart())

        If existingCleat IsNot Nothing Then
            IsExistingCleatAvailable = True
            'the existing cleat is not parallel to the eaves beam
            If Not existingCleat.getSysCSStart().XAxis.IsParallelWith(EavesBraceCleatCS.XAxis) Then
                CleatNotParallel = True
            End If
        End If

        ' SettingOutCS is SystemCS moved SettingOut along its own X axis, so a SettingOut of 500 puts
        ' the origin 500 further along X. The purlin ray cast and the weld both use this
        ' shifted frame.
        Dim SettingOutCS As CS3d = New CS3d()
        SettingOutCS.setFrom(SystemCS)

        Dim BraceVector As Vector3d = New Vector3d()
        Dim BracePoint As Point3d = New Point3d()
        ' The axis is normalised before scaling, so SettingOut is a true distance whatever the
        ' axis length; zero leaves the origin in place and a negative value moves it back along X.
        BraceVector.setFrom(SettingOutCS.XAxis)
        BraceVector.Normalize()
        BraceVector.Multiply(SettingOut)
        BracePoint.setFrom(SettingOutCS.Origin)
        BracePoint.Add(BraceVector)
        SettingOutCS.Origin = BracePoint

        Dim EavesBracePlane As Plane = New Plane()
        ' eaveBraceCS keeps the beam's Z axis, but takes its X and Y from the setting-out frame,
        ' projected onto the plane normal to that Z. Z is then rebuilt as X cross Y, so the frame
        ' stays right-handed even when the projected axes tilt.
        Dim eaveBraceCS As CS3d = verticalBeam.getSysCSStart()
        BracePoint.setFrom(SettingOutCS.Origin)
        ' This origin is only temporary; it is replaced at the end of this block by the point on
        ' the beam's reference axis.
        eaveBraceCS.Origin = BracePoint
        BraceVector.setFrom(SettingOutCS.XAxis)
        EavesBracePlane.CreateFromPointAndNormal(SettingOutCS.Origin, eaveBraceCS.ZAxis)
        BraceVector.Project(EavesBracePlane)
        BraceVector.Normalize()
        eaveBraceCS.XAxis = BraceVector
        BraceVector.setFrom(SettingOutCS.YAxis)
        BraceVector.Project(EavesBracePlane)
        BraceVector.Normalize()
        eaveBraceCS.YAxis = BraceVector
        BraceVector = eaveBraceCS.XAxis.CrossProduct(eaveBraceCS.YAxis)
        BraceVector.Normalize()
        eaveBraceCS.ZAxis = BraceVector

        ' A point on the beam's centre-bottom reference axis comes back in BracePoint; the
        ' direction also returned in BraceVector is not used. The point is then dropped
        ' perpendicularly onto the plane through the setting-out origin normal to its X axis, and
        ' that becomes the frame origin.
        verticalBeam.getRefAxisWCS(eProfRefAxis.CENTRE_BOTTOM, BracePoint, BraceVector)
        EavesBracePlane.CreateFromPointAndNormal(SettingOutCS.Origin, SettingOutCS.XAxis)
        BracePoint.orthoProject(EavesBracePlane)
        eaveBraceCS.Origin = BracePoint
        If IsRidge Then
            ' Turning by PI about Z reverses X and Y. Later ridge offsets use the opposite sign
            ' along X, so the cleat shift and the purlin-side pull-back land on the same world
            ' side as at the eaves.
            eaveBraceCS.RotateCSAroundZ(PI)
        End If

        Dim PointA As Point3d = New Point3d()
        Dim Pointapply As Point3d = New Point3d()
        Dim PackingThickness As Double = 0
        Dim PackingPlate As StraightBeam = Nothing
        Dim exstCleat As StraightBeam = Nothing
        Dim EavesBraceCleat As StraightBeam = Nothing

        ' AssyCol gathers the parts the beam-web bolt will clamp: the vertical beam, then the
        ' eaves cleat and, when present, the packing plate.
        Dim AssyCol As AstObjectsArr = ThisJoint.CreateObjectsArray()

        'Packing plate starts at eaves beam web, then the connection works from the eaves beam web
        If Not IsHotRolled AndAlso Not IsExistingCleatAvailable AndAlso EavesBeamCSKbolt Then
            PointA.setFrom(eaveBraceCS.Origin)
            BraceVector.setFrom(eaveBraceCS.YAxis)
            BraceVector.Normalize()
            BraceVector.Multiply(eBrace.EavesBeamThickness)
            PointA.Add(BraceVector)
            BraceVector.setFrom(eaveBraceCS.ZAxis)
            BraceVector.Normalize()
            BraceVector.Multiply(eBrace.EavesBeamGaugeLine1 - eBrace.PackingPlateEndDist)
            PointA.Add(BraceVector)

            Pointapply.setFrom(PointA)

            BraceVector.setFrom(eaveBraceCS.ZAxis)
            BraceVector.Normalize()
            ' The plate runs GaugeLine2 plus twice the end distance, so its midpoint is the bolt
            ' centre GaugeLine1 + GaugeLine2/2. For example, gauges 60 and 70 with an end distance
            ' of 20 give a run from 40 to 150 with its midpoint at 95.
            BraceVector.Multiply(eBrace.EavesBeamGaugeLine2 + 2 * eBrace.PackingPlateEndDist)
            Pointapply.Add(BraceVector)

            EavesBraceCleatCS.setFrom(eaveBraceCS)
            ' The plate section is set up in eaveBraceCS turned a quarter turn about X.
            EavesBraceCleatCS.RotateCSAroundX(PI / 2)
            Dim PackingPlateRole As Role = ConstructionHelpers.ConstructRole(PackingPlateRoleName + "#20", eClassType.BEAM_MIDDLE_PART, False)
            RoofAntiSagBase1.EnableBeamAttributes(PackingPlateRole)
            PackingPlate = ThisJoint.CreateStraightBeam(eBrace.PpClassName, eBrace.PpSectionName, PackingPlateRole, PointA, Pointapply, EavesBraceCleatCS)
            PackingPlate.refAxis = eProfRefAxis.CENTRE_CENTRE
            PackingPlate.Material = PackingPlateMaterial
            PackingPlate.Coating = PackingPlateCoating
            PackingPlate.Denotation = PackingPlateName
            PackingPlate.Note = PackingPlateOthers
            If PackingPlateCommodity <> "" Then
                PackingPlate.ItemNumber = PackingPlateCommodity
            End If
            ResultObjects.Add(PackingPlate)

            ' PackingThickness holds the plate section's h, not its run. Later steps add it
            ' along Y so the cleat and the brace bottom point clear the plate.
            PackingThickness = PackingPlate.getProfType().getGeometricalData(eProfCommonData.h)
        Else
            ' With an existing cleat, the gap it leaves is treated as packing. Its start point is
            ' taken into eaveBraceCS local coordinates with the inverse matrix, and the web
            ' thickness is subtracted from its distance along Y. For example, local y of -9 with a
            ' thickness of 3 gives 6; a start point nearer than the web thickness gives a negative
            ' value, which pulls later Y offsets back.
            If IsExistingCleatAvailable Then
                BracePoint = existingCleat.StartPoint
                BracePoint.TransformBy(eaveBraceCS.Matrix3d.Inverse)
                PackingThickness = Abs(BracePoint.y)
                PackingThickness = PackingThickness - eBrace.EavesBeamThickness
            End If
        End If

        AssyCol.Add(verticalBeam)

        Dim WBAxis As Axis = New Axis()
        Dim IntersectionA As Point3d = New Point3d()
        Dim IsIntersectionA As Boolean = False

        EavesBraceCleatCS.setFrom(eaveBraceCS)

        If IsHotRolled Then
            ' For hot-rolled beams the cleat frame is turned half a turn about X. Its origin is
            ' found by casting a ray back along -Y, from a large local Y at half the beam depth,
            ' onto the beam body.
            EavesBraceCleatCS.RotateCSAroundX(PI)

            BracePoint.Create(0, 99999, verticalBeam.getProfType().getGeometricalData(eProfCommonData.h) / 2)
            ' Points built in eaveBraceCS local coordinates go to world coordinates with its
            ' matrix; this is the reverse of the inverse transform used for the existing cleat.
            BracePoint.TransformBy(eaveBraceCS.Matrix3d)

            'create the intersection axis
            WBAxis.Direction.setFrom(eaveBraceCS.YAxis)
            WBAxis.Direction.Multiply(-1)
            WBAxis.Origin.setFrom(BracePoint)

            'get the intersection point with the web of the beam
            IsIntersectionA = WBAxis.IntersectWithBeam(verticalBeam, IntersectionA, eBodyContext.kNormalBody, True, False)

            ' With no hit on the beam body there is nowhere to seat the cleat, so the rule is
            ' cancelled instead of placing parts at an undefined point.
            If Not IsIntersectionA Then
                Throw New CancelRuleException
            Else
                EavesBraceCleatCS.Origin = IntersectionA
            End If
        Else
            BraceVector.setFrom(eaveBraceCS.ZAxis)
            BraceVector.Normalize()
            ' For cold-formed beams the bolt frame sits at the centre of the bolt group along Z,
            ' for example 60 + 70/2 = 95. This origin is used only for the web bolt; the cleat
            ' frame is rebuilt below.
            BraceVector.Multiply(eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
            BracePoint.setFrom(eaveBraceCS.Origin)
            BracePoint.Add(BraceVector)
            EavesBraceCleatCS.Origin = BracePoint
        End If

        Dim CSKBoltType As String
        ' Countersunk bolts are used only for cold-formed beams with EavesBeamCSKbolt set;
        ' hot-rolled beams always take the general BoltType.
        If EavesBeamCSKbolt AndAlso Not IsHotRolled Then
            CSKBoltType = "CSK"
        Else
            CSKBoltType = BoltType
        End If

        '----------------------------------------------------------
        ' create middle or CSK bolt depending on location of bolts
        '----------------------------------------------------------
        m_EavesStiffBoltsRole.Attribute(eAttributeCodes.BOLT_ICD_TYPE_BGEO) = 0
        ' Rotate EaveBraceCleat for Bolt
        EavesBraceCleatCS.RotateCSAroundX(PI / 2)
        Dim boltEB As Bolt
        If Not IsExistingCleatAvailable Then
            ' The hot-rolled bolt uses m_EavesBoltsRole and a fixed 86 where the cold-formed bolt,
            ' with m_EavesStiffBoltsRole, passes EavesBeamGaugeLine2.
            If IsHotRolled Then
                boltEB = ThisJoint.CreateBoltInfinitMid(m_EavesBoltsRole,
                BoltGrade,
                CSKBoltType,
                0,         ' YZero
                86,
                1,         ' ZZero
                2,
                eBrace.WebBoltsDiameter,
                EavesBraceCleatCS)
            Else
                boltEB = ThisJoint.CreateBoltInfinitMid(m_EavesStiffBoltsRole,
                BoltGrade,
                CSKBoltType,
                0,
                eBrace.EavesBeamGaugeLine2,      'YZero
                1,    ' ZZero
                2,
                eBrace.WebBoltsDiameter,
                EavesBraceCleatCS)
            End If

            boltEB.AssemblyLocation = eAssembleLocation.MAIN_PART_ASSEMBLY
            boltEB.BoltSet = BoltAssembly
            ' New bolts get assembly location, bolt set and hole tolerance here; a bolt reused
            ' from an existing cleat keeps its own settings.
            boltEB.SetHoleTolerance(2, True)
            ResultObjects.Add(boltEB)
        Else
            ' Both branches take the web bolt already on the existing cleat. Only the parallel
            ' case records exstCleat, which the width lookup below reads under the same condition.
            If Not CleatNotParallel Then
                boltEB = GetCleatWebBolt(existingCleat)
                If boltEB Is Nothing Then
                    ' The user sees a message text looked up by id 83600 before the rule is
                    ' cancelled.
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83600), vbExclamation, ApplicationTitle)
                    Throw New CancelRuleException
                End If
                exstCleat = existingCleat
            Else
                boltEB = GetCleatWebBolt(existingCleat)
                If boltEB Is Nothing Then
                    MsgBox(GeneralHelpers.DatabaseUtilities.GetGUIString(83600), vbExclamation, ApplicationTitle)
                    Throw New CancelRuleException
                End If
            End If
        End If

        Dim ExistingCleatWidth As Double = 0
        ' The cleat frame is rebuilt for the part itself. For hot-rolled beams it sits on the web
        ' hit; otherwise it is pushed out along Y past the web, the packing and any parallel
        ' existing cleat, then moved to the gauge centre along Z. For example, thickness 3 plus
        ' packing 6 plus width 0 gives 9.
        EavesBraceCleatCS.setFrom(eaveBraceCS)
        If IsHotRolled Then
            EavesBraceCleatCS.Origin = IntersectionA
        Else
            If IsExistingCleatAvailable AndAlso Not CleatNotParallel Then
                ' For a parallel existing cleat, its section width b is added, so the new cleat
                ' sits on the far side of it.
                ExistingCleatWidth = exstCleat.getProfType().getGeometricalData(eProfCommonData.b)
            Else
                ExistingCleatWidth = 0
            End If

            BraceVector.setFrom(EavesBraceCleatCS.YAxis)
            BraceVector.Normalize()
            BraceVector.Multiply(eBrace.EavesBeamThickness + PackingThickness + ExistingCleatWidth)
            BracePoint.setFrom(EavesBraceCleatCS.Origin)
            BracePoint.Add(BraceVector)
            EavesBraceCleatCS.Origin = BracePoint

            BraceVector.setFrom(EavesBraceCleatCS.ZAxis)
            BraceVector.Normalize()
            BraceVector.Multiply(eBrace.EavesBeamGaugeLine1 + eBrace.EavesBeamGaugeLine2 / 2)
            BracePoint.setFrom(EavesBraceCleatCS.Origin)
            BracePoint.Add(BraceVector)

            EavesBraceCleatCS.Origin = BracePoint
        End If

        PointA.setFrom(EavesBraceCleatCS.Origin)
        Pointapply.setFrom(EavesBraceCleatCS.Origin)

        BraceVector.setFrom(eaveBraceCS.ZAxis)
        BraceVector.Normalize()
        ' The cleat ends straddle the origin by half BottomCleatLength along Z; a length of 150
        ' places them at +75 and -75.
        BraceVector.Multiply(eBrace.BottomCleatLength / 2)
        PointA.Add(BraceVector)
        BraceVector.Multiply(-1)
        Pointapply.Add(BraceVector)

        BraceVector.setFrom(eaveBraceCS.XAxis)
        BraceVector.Normalize()

        ' The role name appends the purlin and row counters as text; for example, purlin 1 and row
        ' 2 give the suffix "#412".
        m_EavesBraceCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#4" & CStr(m_PurlinCount) & CStr(m_RowCount), eClassType.BEAM_MIDDLE_PART, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)

        If IsRidge = True Then
            ' Both ends shift by SetoutDistance + BottomCleatThickness along the flipped X.
            ' Combined with the negative shift used in the eaves branch, the world direction is
            ' the same in both cases; for example, 40 + 8 moves the cleat 48.
            BraceVector.Multiply(eBrace.SetoutDistance + eBrace.BottomCleatThickness)
            PointA.Add(BraceVector)
            Pointapply.Add(BraceVector)
            If IsExistingCleatAvailable AndAlso Not CleatNotParallel Then
                ' The frame is turned about Y only for creating the ridge cleat and is turned back
                ' immediately, leaving EavesBraceCleatCS as it was for later reads of its origin.
                EavesBraceCleatCS.RotateCSAroundY(-PI / 2)
                EavesBraceCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName,
                                                              eBrace.BottomCleatSectionName,
                                                              m_EavesBraceCleatRole,
                                                              PointA,
                                                              Pointapply,
                                                              EavesBraceCleatCS)

                EavesBraceCleatCS.RotateCSAroundY(PI / 2)

                EavesBraceCleat.refAxis = eProfRefAxis.CENTRE_BOTTOM
                EavesBraceCleat.Material = EavesBraceCleatMaterial
                EavesBraceCleat.Coating = EavesBraceCleatCoating
                EavesBraceCleat.Denotation = EavesBraceCleatName
                EavesBraceCleat.Note = EavesBraceCleatOthers
                '--------------------------------------------------------
                ' Set Commodity.
                '--------------------------------------------------------
                If EavesBraceCleatCommodity <> "" Then
                    EavesBraceCleat.ItemNumber = EavesBraceCleatCommodity
                End If

                ResultObjects.Add(EavesBraceCleat)
                AssyCol.Add(EavesBraceCleat)
                If Not IsHotRolled AndAlso Not IsExistingCleatAvailable AndAlso EavesBeamCSKbolt Then
                    AssyCol.Add(PackingPlate)
                End If

                ' The bolt, whether new or taken from a parallel existing cleat, now clamps the
                ' vertical beam, the new cleat and any packing plate together.
                boltEB.Connect(AssyCol, eAssembleLocation.MAIN_PART_ASSEMBLY)

            ElseIf Not IsExistingCleatAvailable Then
                EavesBraceCleatCS.RotateCSAroundY(-PI / 2)
                EavesBraceCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName,
                                                             eBrace.BottomCleatSectionName,
                                                             m_EavesBraceCleatRole,
                                                             PointA,
                                                             Pointapply,
                                                             EavesBraceCleatCS)
                EavesBraceCleatCS.RotateCSAroundY(PI / 2)

                EavesBraceCleat.refAxis = eProfRefAxis.CENTRE_BOTTOM
                EavesBraceCleat.Material = EavesBraceCleatMaterial
                EavesBraceCleat.Coating = EavesBraceCleatCoating
                EavesBraceCleat.Denotation = EavesBraceCleatName
                EavesBraceCleat.Note = EavesBraceCleatOthers
                '--------------------------------------------------------
                ' Set Commodity.
                '--------------------------------------------------------
                If EavesBraceCleatCommodity <> "" Then
                    EavesBraceCleat.ItemNumber = EavesBraceCleatCommodity
                End If

                ResultObjects.Add(EavesBraceCleat)
                AssyCol.Add(EavesBraceCleat)
                If Not IsHotRolled AndAlso Not IsExistingCleatAvailable AndAlso EavesBeamCSKbolt Then
                    AssyCol.Add(PackingPlate)
                End If

                boltEB.Connect(AssyCol, eAssembleLocation.MAIN_PART_ASSEMBLY)
            Else
                ' A non-parallel existing cleat is used directly and no new cleat is made; the
                ' reused bolt is not reconnected in this branch.
                EavesBraceCleat = existingCleat
            End If
        Else
            If Not CleatNotParallel Then
                BraceVector.Multiply(-1 * (eBrace.SetoutDistance + eBrace.BottomCleatThickness))
                PointA.Add(BraceVector)
                Pointapply.Add(BraceVector)

                ' At the eaves the cleat runs from Pointapply to PointA, the reverse of the ridge
                ' order, and the frame is not turned about Y.
                EavesBraceCleat = ThisJoint.CreateStraightBeam(eBrace.BottomCleatClassName,
                                                             eBrace.BottomCleatSectionName,
                                                             m_EavesBraceCleatRole,
                                                             Pointapply,
                                                             PointA,
                                                             EavesBraceCleatCS)
                EavesBraceCleat.refAxis = eProfRefAxis.CENTRE_BOTTOM
                EavesBraceCleat.Material = EavesBraceCleatMaterial
                EavesBraceCleat.Coating = EavesBraceCleatCoating
                EavesBraceCleat.Denotation = EavesBraceCleatName
                EavesBraceCleat.Note = EavesBraceCleatOthers
                '--------------------------------------------------------
                ' Set Commodity.
                '--------------------------------------------------------
                If EavesBraceCleatCommodity <> "" Then
                    EavesBraceCleat.ItemNumber = EavesBraceCleatCommodity
                End If
                ResultObjects.Add(EavesBraceCleat)
                AssyCol.Add(EavesBraceCleat)
                If Not IsHotRolled AndAlso Not IsExistingCleatAvailable AndAlso EavesBeamCSKbolt Then
                    AssyCol.Add(PackingPlate)
                End If

                boltEB.Connect(AssyCol, eAssembleLocation.MAIN_PART_ASSEMBLY)
            Else
                If CleatNotParallel Then
                    ' In this branch the existing cleat is non-parallel, so it is used as the
                    ' eaves cleat as it stands.
                    EavesBraceCleat = existingCleat
                End If

            End If
        End If

        'bolt or hole CSK on eaves beam
        If EavesBeamCSKbolt AndAlso Not IsHotRolled AndAlso Not IsExistingCleatAvailable Then
            Dim CskHoleDefinition As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()
            CskHoleDefinition.HoleType = eHoleType.CountersunkHeadInside
            CskHoleDefinition.HoleTolerance = 2
            CskHoleDefinition.HoleHeadDiameter = eBrace.WebBoltsDiameter * 2
            CskHoleDefinition.HoleSunkDepth = 7
            CskHoleDefinition.HoleAlpha_e = 90
            boltEB.ChangeHole(verticalBeam, CskHoleDefinition)
        End If
        'middle hole dia
        If Not IsHotRolled AndAlso Not IsExistingCleatAvailable AndAlso EavesBeamCSKbolt Then
            Dim PackingPlateHoleDefinition As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()
            PackingPlateHoleDefinition.HoleType = eHoleType.RoundHole
            ' The tolerance is the gap between the required plate hole and the bolt; for example,
            ' a hole of 18 with a bolt of 12 gives 6.
            PackingPlateHoleDefinition.HoleTolerance = eBrace.PackingPlateHoleDia - eBrace.WebBoltsDiameter
            boltEB.ChangeHole(PackingPlate, PackingPlateHoleDefinition)
        End If

        ' SettingOutCS shares SystemCS's axes because only its origin moved. The ray therefore
        ' starts at a large local Y over the purlin gauge centre and runs back along -Y onto the
        ' first purlin, or the last one at the ridge.
        WBAxis.Direction.setFrom(SystemCS.YAxis)
        BracePoint.Create(0, 999999, PurlinData.GaugeLine1 + PurlinData.GaugeLine2 / 2)
        WBAxis.Direction.Multiply(-1)
        BracePoint.TransformBy(SettingOutCS.Matrix3d)
        WBAxis.Origin.setFrom(BracePoint)
        'get the intersection point with the web of the purlin
        If IsRidge = True Then
            IsIntersectionA = WBAxis.IntersectWithBeam(Purlins(Purlins.Count - 1), IntersectionA, eBodyContext.kNormalBody, True, False)
        Else
            IsIntersectionA = WBAxis.IntersectWithBeam(Purlins(0), IntersectionA, eBodyContext.kNormalBody, True, False)
        End If

        ' Without a hit on the purlin web the brace has no top end, so the rule is cancelled.
        If Not IsIntersectionA Then
            Throw New CancelRuleException
        End If

        'Now the eaves brace will be created from the column web to the web of the purlin
        Pointapply.setFrom(IntersectionA)
        BraceVector.setFrom(eaveBraceCS.XAxis)
        BraceVector.Normalize()
        ' The purlin-side point is pulled back SetoutDistance along eaveBraceCS X. At the ridge
        ' both that axis and this vector are negated, so the two flips cancel and the world offset
        ' is the same as at the eaves.
        BraceVector.Multiply(eBrace.SetoutDistance * -1)

        If IsRidge = True Then BraceVector.Multiply(-1)
        Pointapply.Add(BraceVector)

        BraceVector.setFrom(SystemCS.YAxis)
        BraceVector.Normalize()
        If IsRidge Then BraceVector.Multiply(-1)

        ' The bottom point lies along eaveBraceCS Y. For hot-rolled beams it is BottomPointOffset
        ' from the web-hit cleat origin. Otherwise it is past web, offset, cleat width and
        ' packing, for example 3 + 10 + 0 + 6 = 19. That point and direction define the
        ' fixing-face plane.
        BraceVector.setFrom(eaveBraceCS.YAxis)
        BraceVector.Normalize()
        If IsHotRolled Then
            BraceVector.Multiply(eBrace.BottomPointOffset)

            BracePoint.setFrom(EavesBraceCleatCS.Origin)
        Else
            BraceVector.Multiply(eBrace.EavesBeamThickness + eBrace.BottomPointOffset + ExistingCleatWidth + PackingThickness)

            BracePoint.setFrom(eaveBraceCS.Origin)
        End If

        BracePoint.Add(BraceVector)

        'construct the plane that represents the fixing face
        EavesBracePlane.CreateFromPointAndNormal(BracePoint, BraceVector)
        PointA.setFrom(Pointapply)

        ' The brace start is the purlin-side point projected along SystemCS Y onto the fixing
        ' face, so the brace runs from the face to the purlin side.
        PointA.Project(EavesBracePlane, SystemCS.YAxis)

        EavesBraceCleatCS.setFrom(eaveBraceCS)
        ' The brace frame is eaveBraceCS turned a quarter turn about Z, then turned about X. Ridge
        ' RoundLok without a diagonal brace at index NumberOfPurlins - 2 turns by -PI/2, other
        ' ridge cases by PI, and eaves cases by PI/2.
        EavesBraceCleatCS.RotateCSAroundZ(PI / 2)

        m_EavesBraceRole = ConstructionHelpers.ConstructRole(EavesBraceRoleName & "#3" & CStr(m_PurlinCount) & CStr(m_RowCount), eClassType.BEAM_MIDDLE_PART, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceRole)
        If IsRidge Then
            If SagbarType = "RoundLok" AndAlso Not m_IsDiagonalBrace(NumberOfPurlins - 2, m_NumberOfRows) Then
                EavesBraceCleatCS.RotateCSAroundX(-PI / 2)
            Else
                EavesBraceCleatCS.RotateCSAroundX(PI)
            End If
        Else
            EavesBraceCleatCS.RotateCSAroundX(PI / 2)
        End If

        Dim EavesBraceBeam As StraightBeam
        ' The brace is the main part of its assembly, carrying EavesBracePrefix and LotOrPhase,
        ' while the cleats and the packing plate stay secondary parts.
        EavesBraceBeam = ThisJoint.CreateStraightBeam(eBrace.TieClassName, eBrace.TieSectionName, m_EavesBraceRole, PointA, Pointapply, EavesBraceCleatCS)
        EavesBraceBeam.refAxis = eProfRefAxis.CENTRE_BOTTOM
        EavesBraceBeam.Material = EavesBraceMaterial
        EavesBraceBeam.Coating = EavesBraceCoating
        EavesBraceBeam.Denotation = EavesBraceName
        EavesBraceBeam.Note = EavesBraceOthers
        '--------------------------------------------------------
        ' Set Commodity.
        '--------------------------------------------------------
        If EavesBraceCommodity <> "" Then
            EavesBraceBeam.ItemNumber = EavesBraceCommodity
        End If
        '--------------------------------------------------------
        ' Set Block Packnote Settings.
        '--------------------------------------------------------
        EavesBraceBeam.IsMainPart = (True)
        EavesBraceBeam.MainPartPrefix = EavesBracePrefix
        EavesBraceBeam.Assembly = LotOrPhase

        ResultObjects.Add(EavesBraceBeam)

        'cut the beam
        Dim ShorteningPlane As Plane = New Plane()
        ' The vector points from the brace end back toward its start. It has length TopPointOffset
        ' at the ridge, or TopPointOffset plus purlin thickness at the eaves, for example 10 + 2 =
        ' 12. The plane through the shifted point trims the end.
        BraceVector = Pointapply.Subtract(PointA)
        BraceVector.Normalize()
        If IsRidge Then
            BraceVector.Multiply(-eBrace.TopPointOffset)
        Else
            BraceVector.Multiply(-eBrace.TopPointOffset + -PurlinData.Thickness)
        End If
        Pointapply.Add(BraceVector)
        ShorteningPlane.CreateFromPointAndNormal(Pointapply, BraceVector)
        Dim BeamShorteningEaves As BeamShortening
        BeamShorteningEaves = EavesBraceBeam.addBeamShortening(eBeamEnd.END_BEAM_END, ShorteningPlane)

        ResultObjects.Add(BeamShorteningEaves)

        Dim BBPointAApplyWeld As Point3d = New Point3d()
        ' The shortened end point is kept as the weld location, because Pointapply is reused for
        ' the purlin cleat next.
        BBPointAApplyWeld.setFrom(Pointapply)
        PointA.setFrom(IntersectionA)
        ' The purlin cleat base starts at the purlin web hit. At the eaves on cold-formed beams it
        ' moves back by the purlin thickness along -Y; ridge and hot-rolled cases zero that step.
        BraceVector.setFrom(SystemCS.YAxis)
        BraceVector.Normalize()
        BraceVector.Multiply(-PurlinData.Thickness)
        If IsRidge OrElse IsHotRolled Then BraceVector.Multiply(0)
        PointA.Add(BraceVector)

        BraceVector.setFrom(SystemCS.XAxis)
        BraceVector.Normalize()
        ' The base then moves SetoutDistance + TopCleatThickness against SystemCS X; this axis is
        ' not flipped at the ridge.
        BraceVector.Multiply((eBrace.SetoutDistance + eBrace.TopCleatThickness) * -1)

        PointA.Add(BraceVector)
        Pointapply.setFrom(PointA)

        BraceVector.setFrom(SystemCS.ZAxis)
        BraceVector.Normalize()
        ' Half of m_DBStrutData.Cleat.Lenght along SystemCS Z, reversed at the ridge, sets the
        ' cleat's extent.
        BraceVector.Multiply(m_DBStrutData.Cleat.Lenght / 2)

        Dim OutOfPlane As Boolean = False
        Dim CreateDiagStruts As Boolean = False
        ' The cleat counts as out of plane at the ridge when a diagonal brace is at index
        ' NumberOfPurlins - 2 or there is no sag bar. At the eaves it counts as out of plane with
        ' no sag bar, a purlin height over 300, or a diagonal brace at index 0.
        If IsRidge Then
            BraceVector.Multiply(-1)
            If m_IsDiagonalBrace(NumberOfPurlins - 2, m_NumberOfRows) Then
                OutOfPlane = True
            ElseIf SagbarType = "None" Then
                OutOfPlane = True
            End If
        Else
            If SagbarType = "None" Then
                OutOfPlane = True
            ElseIf PurlinData.Height > 300 Then
                OutOfPlane = True
            ElseIf m_IsDiagonalBrace(0, m_NumberOfRows) Then
                OutOfPlane = True
            End If
        End If

        ' For clip "SA" or out-of-plane cases, PointA moves half a length one way and Pointapply
        ' half the other, so a length of 100 gives a 100 long cleat centred on the base. Otherwise
        ' only Pointapply moves, giving a 50 long cleat from the base.
        If clipType = "SA" OrElse OutOfPlane = True Then
            PointA.Add(BraceVector)
            CreateDiagStruts = True
        End If
        BraceVector.Multiply(-1)
        Pointapply.Add(BraceVector)
        EavesBraceCleatCS.setFrom(SystemCS)
        If IsRidge Then
            EavesBraceCleatCS.RotateCSAroundX(-PI / 2)
        Else
            EavesBraceCleatCS.RotateCSAroundX(PI / 2)
        End If

        Dim FBCleat As StraightBeam

        If CreateDiagStruts Then
            m_FBCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#7" & CStr(m_PurlinCount) & CStr(m_RowCount), eClassType.BEAM_MIDDLE_PART, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_FBCleatRole)
            FBCleat = ThisJoint.CreateStraightBeam(m_StrutData.Cleat.ClassName,
                                                   m_StrutData.Cleat.SectionName,
                                                   m_FBCleatRole,
                                                   Pointapply,
                                                   PointA,
                                                   EavesBraceCleatCS)
        Else
            ' This role name repeats the row counter, so purlin 1 and row 2 give "#7122" rather
            ' than "#712", keeping it apart from the diagonal-strut cleat role.
            m_FBCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#7" & CStr(m_PurlinCount) & CStr(m_RowCount) & CStr(m_RowCount), eClassType.BEAM_MIDDLE_PART, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_FBCleatRole)
            FBCleat = ThisJoint.CreateStraightBeam(m_StrutData.RidgeCleatClassName,
                                                   m_StrutData.RidgeCleatSectionName,
                                                   m_FBCleatRole,
                                                   Pointapply,
                                                   PointA,
                                                   EavesBraceCleatCS)
        End If

        FBCleat.refAxis = eProfRefAxis.CENTRE_BOTTOM
        FBCleat.Material = EavesBraceCleatMaterial
        FBCleat.Coating = EavesBraceCleatCoating
        FBCleat.Denotation = EavesBraceCleatName
        FBCleat.Note = EavesBraceCleatOthers
        '--------------------------------------------------------
        ' Set Commodity.
        '--------------------------------------------------------
        If EavesBraceCleatCommodity <> "" Then
            FBCleat.ItemNumber = EavesBraceCleatCommodity
        End If
        ResultObjects.Add(FBCleat)

        Dim ColObjects As AstObjectsArr
        ColObjects = ThisJoint.CreateObjectsArray()

        Dim purlinidx As Integer = 0  ' PurlinBB (FRONT) == 0
        If IsRidge Then purlinidx = Purlins.Count - 1

        ' The existing fixing bolt is skipped only at the eaves, with more than two purlins, a
        ' diagonal brace at index 1 and clip type "SB".
        Dim IgnoreFixingBolt As Boolean = False
        If Not IsRidge Then
            If NumberOfPurlins > 2 Then
                If m_IsDiagonalBrace(1, m_NumberOfRows) Then
                    If clipType = "SB" Then
                        IgnoreFixingBolt = True
                    End If
                End If
            End If
        End If

        Dim BoltSelected As Bolt
        ' An existing strut fixing bolt for this row and purlin is reused: its connected objects
        ' become the set, and the new cleat is added and reconnected to it.
        If Not m_StrutFixingBolts(m_RowCount, purlinidx) Is Nothing AndAlso Not IgnoreFixingBolt Then
            ColObjects = m_StrutFixingBolts(m_RowCount, purlinidx).GetConnectedObjects()
            BoltSelected = m_StrutFixingBolts(m_RowCount, purlinidx)
        Else
            ' With no sag bar, the new bolt sits at the purlin web hit and passes GaugeLine2;
            ' otherwise a bolt is placed half GaugeLine2 along -Z from the hit, or +Z at the
            ' ridge.
            If SagbarType = "None" Then
                BracePoint.setFrom(IntersectionA)

                If IsRidge Then
                    ColObjects.Add(Purlins(Purlins.Count - 1))
                Else
                    ColObjects.Add(Purlins(0))
                End If
                EavesBraceCleatCS.Origin = BracePoint
                BoltSelected = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole,
                                                                BoltGrade,
                                                                BoltType,
                                                                0,      ' YZero
                                                                PurlinData.GaugeLine2,
                                                                1,      ' ZZero
                                                                2,
                                                                Me.m_StrutData.BoltDiameter,
                                                                EavesBraceCleatCS)
                BoltSelected.AssemblyLocation = eAssembleLocation.MAIN_PART_ASSEMBLY
                BoltSelected.BoltSet = BoltAssembly
                BoltSelected.SetHoleTolerance(2, True)
            Else
                'bolt is in middle of purlin web
                BracePoint.setFrom(IntersectionA)
                BraceVector.setFrom(SystemCS.ZAxis)
                BraceVector.Normalize()
                BraceVector.Multiply(PurlinData.GaugeLine2 / -2)

                If IsRidge = True Then
                    ColObjects.Add(Purlins(Purlins.Count - 1))
                    BraceVector.Multiply(-1)
                Else
                    ColObjects.Add(Purlins(0))
                End If

                BracePoint.Add(BraceVector)
                EavesBraceCleatCS.Origin = BracePoint
                BoltSelected = ThisJoint.CreateBoltInfinitMid(m_StrutBoltsRole,
                                                                BoltGrade,
                                                                BoltType,
                                                                0,      ' YZero
                                                                0,      ' ZZero
                                                                1,
                                                                1,
                                                                Me.m_StrutData.BoltDiameter,
                                                                EavesBraceCleatCS)
                BoltSelected.AssemblyLocation = eAssembleLocation.MAIN_PART_ASSEMBLY
                BoltSelected.BoltSet = BoltAssembly
                BoltSelected.SetHoleTolerance(2, True)
            End If
        End If
        ' Whichever bolt was chosen, it now clamps the purlin, or the parts it already held,
        ' together with the new purlin cleat.
        ColObjects.Add(FBCleat)
        BoltSelected.Connect(ColObjects, eAssembleLocation.MAIN_PART_ASSEMBLY)
        ResultObjects.Add(BoltSelected)

        Dim BraceWeld As Weld
        '***************************************************************
        ' creating the weld between the cleat and the eaves brace 
        '**************************************************************
        BraceWeld = ThisJoint.CreateWeld(m_WeldRole,
        CType(UpperWeldType, eWeldType),
        UpperWeldSize,
        BBPointAApplyWeld,
        SettingOutCS)
        BraceWeld.AssemblyLocation = eAssembleLocation.ON_SITE_ASSEMBLY

        BraceWeld.ChangeSeamType(eWeldSeam.UPPERSEAM,
        UpperWeldType,
        UpperWeldShape,
        UpperWeldPreparation,
        UpperWeldSize,
        LowerWeldUpperDist)

        BraceWeld.ChangeSeamType(eWeldSeam.LOWERSEAM,
        LowerWeldType,
        LowerWeldShape,
        LowerWeldPreparation,
        LowerWeldSize,
        LowerWeldUpperDist)
        BraceWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        ColObjects = ThisJoint.CreateObjectsArray()
        ' EavesBraceCleat has been assigned on every path by this point, either a new cleat or the
        ' non-parallel existing one, so the weld always joins three parts.
        ColObjects.Add(EavesBraceBeam)
        ColObjects.Add(EavesBraceCleat)
        ColObjects.Add(FBCleat)
        BraceWeld.Connect(ColObjects, eAssembleLocation.ON_SITE_ASSEMBLY)

        ResultObjects.Add(BraceWeld)

    End Sub

#End Region

End Class
