' Builds the eaves stiffener assembly at one anti-sag rail position. The reference point is
' projected onto a plane through the eaves beam flange axis, and that point becomes the origin of
' a local frame that places every part. With countersunk bolts a packing plate is built first, and
' its width (PPOffset) pushes every later part outward along the frame's Y axis. Then come the
' stiffener cleat, a flange bolt group with slotted holes, an optional bottom brace cleat, and the
' web bolts. BoltsNormal and BoltsPos are reused as scratch vectors, so each step resets them
' before use.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Builds the parts around the point refPoint using the axes of thisCS, and bolts HangerCleat
    ''' to the stiffener and eaves beam; IsSRS together with UseTurnedSRS picks the flange bolt
    ''' layout and slot offsets.
    ''' </summary>
    Private Sub CreateTalvedexEavesStiffeners(thisCS As DSCGEOMCOMLib.CS3d, refPoint As DSCGEOMCOMLib.Point3d,
                                            HangerCleat As AstSTEELAUTOMATIONLib.StraightBeam, Optional IsSRS As Boolean = False)

        Dim BeamCS As New DSCGEOMCOMLib.CS3d
        BeamCS.setFrom(thisCS)

        Dim RailPlane As New DSCGEOMCOMLib.plane
        Dim BoltsPos As New DSCGEOMCOMLib.Point3d
        Dim BoltsNormal As New DSCGEOMCOMLib.Vector3d
        ' Only the point on the flange reference axis is kept; the returned normal is replaced by
        ' thisCS Z so the plane contains that point and is perpendicular to thisCS Z.
        EavesBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.ISTRAIGHT_BEAM_FLANGE, BoltsPos, BoltsNormal)
        BoltsNormal.setFrom(thisCS.ZAxis)
        RailPlane.CreateFromPointAndNormal(BoltsPos, BoltsNormal)
        ' refPoint is projected onto that plane and becomes the origin of BeamCS.
        BoltsPos.setFrom(refPoint)
        BoltsPos.orthoProject(RailPlane)

        BeamCS.Origin = BoltsPos
        ' In the rotated frame, later steps offset across the eaves beam thickness along Y and
        ' along the gauge lines along Z.
        BeamCS.RotateCSAroundX(-Math.PI / 2)

        Dim StiffenerBeamPos1 As New DSCGEOMCOMLib.Point3d
        Dim StiffenerBeamPos2 As New DSCGEOMCOMLib.Point3d
        Dim StiffenerBeamCS As New DSCGEOMCOMLib.CS3d

        Dim Packingplate As AstSTEELAUTOMATIONLib.StraightBeam = Nothing
        ' Stays 0 without countersunk bolts, so every later Y offset reduces to the eaves beam
        ' thickness alone.
        Dim PPOffset As Double = 0.0
        If CounterSunkBolts Then

            ' Packing plate centre: out by the beam thickness, then up by GaugeLine1 +
            ' GaugeLine2/2, the midpoint of the two gauge lines; with gauges 60 and 70 that is 95.
            StiffenerBeamPos1.setFrom(BeamCS.Origin)
            BoltsNormal.setFrom(BeamCS.YAxis)
            BoltsNormal.Normalize()
            BoltsNormal.Multiply(EavesBraceData.EavesBeamThickness)
            StiffenerBeamPos1.Add(BoltsNormal)

            BoltsNormal.setFrom(BeamCS.ZAxis)
            BoltsNormal.Normalize()
            BoltsNormal.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
            StiffenerBeamPos1.Add(BoltsNormal)

            StiffenerBeamPos2.setFrom(StiffenerBeamPos1)

            ' Each end sits half of (GaugeLine2 + 2 * PackingPlateEndDist) from the centre; with
            ' 70 and 25 that is 60 each way, a plate 120 long.
            BoltsNormal.Normalize()
            BoltsNormal.Multiply(-(EavesBraceData.EavesBeamGaugeLine2 + EavesBraceData.PackingPlateEndDist * 2) / 2)
            StiffenerBeamPos1.Add(BoltsNormal)

            BoltsNormal.Multiply(-1)
            StiffenerBeamPos2.Add(BoltsNormal)
            StiffenerBeamCS.setFrom(BeamCS)
            StiffenerBeamCS.RotateCSAroundY(Math.PI / 2)
            StiffenerBeamCS.RotateCSAroundX(Math.PI / 2)
            ' Role name joins the "#50" suffix with the rail and row counts.
            m_PackingPlateRole = ConstructionHelpers.ConstructRole(PackingPlateRoleName & "#50" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.ACAD_OBJ_ISTRAIGHTBEAM, False)
            RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)
            Packingplate =
                ThisJoint.CreateStraightBeam(EavesBraceData.PpClassName,
                                             EavesBraceData.PpSectionName,
                                             m_PackingPlateRole,
                                             StiffenerBeamPos1, StiffenerBeamPos2, StiffenerBeamCS)
            Packingplate.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.ISTRAIGHT_BEAM_WEB
            Packingplate.Material = PackingPlateMaterial
            Packingplate.Coating = PackingPlateCoating
            Packingplate.Denotation = PackingPlateName
            Packingplate.Note = PackingPlateOthers
            ' Item number is set only for a non-empty commodity string.
            If Not PackingPlateCommodity = "" Then Packingplate.ItemNumber = PackingPlateCommodity
            ResultObjects.Add(Packingplate)


            ' Plate width is read back from the created profile and used as PPOffset in every
            ' later outward offset.
            PPOffset = Packingplate.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ISTRAIGHT_PROF_WIDTH)

            BoltsNormal.setFrom(BeamCS.YAxis)
            BoltsNormal.Normalize()
            BoltsNormal.Multiply(PPOffset)

        End If

        ' Both stiffener ends are raised by StiffenerBottomGap along Z, then moved out by the
        ' thickness plus PPOffset so the stiffener sits on the packing plate when one exists.
        StiffenerBeamPos1.setFrom(BeamCS.Origin)
        StiffenerBeamPos2.setFrom(BeamCS.Origin)
        BoltsNormal.setFrom(BeamCS.ZAxis)
        BoltsNormal.Normalize()
        BoltsNormal.Multiply(EavesBraceData.StiffenerBottomGap)
        StiffenerBeamPos1.Add(BoltsNormal)
        StiffenerBeamPos2.Add(BoltsNormal)

        BoltsNormal.setFrom(BeamCS.YAxis)
        BoltsNormal.Normalize()
        BoltsNormal.Multiply(EavesBraceData.EavesBeamThickness + PPOffset)
        StiffenerBeamPos1.Add(BoltsNormal)
        StiffenerBeamPos2.Add(BoltsNormal)

        ' Ends are spread along thisCS X by half StiffenerLength each way; a length of 200 gives
        ' ±100, centred on the projected point.
        BoltsNormal.setFrom(thisCS.XAxis)
        BoltsNormal.Normalize()
        BoltsNormal.Multiply(EavesBraceData.StiffenerLength / 2)
        StiffenerBeamPos1.Add(BoltsNormal)

        BoltsNormal.Multiply(-1)
        StiffenerBeamPos2.Add(BoltsNormal)

        StiffenerBeamCS.setFrom(BeamCS)

        m_EavesStiffenerCleatRole = ConstructionHelpers.ConstructRole(EavesStiffenerCleatRoleName & "#4" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.ACAD_OBJ_ISTRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesStiffenerCleatRole)
        Dim StiffenerBeam As AstSTEELAUTOMATIONLib.StraightBeam
        StiffenerBeam = ThisJoint.CreateStraightBeam(EavesBraceData.StiffenerClassName, EavesBraceData.StiffenerSectionName, m_EavesStiffenerCleatRole, StiffenerBeamPos1, StiffenerBeamPos2, StiffenerBeamCS)
        StiffenerBeam.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.ISTRAIGHT_BEAM_FLANGE
        StiffenerBeam.Material = EavesStiffenerCleatMaterial
        StiffenerBeam.Coating = EavesStiffenerCleatCoating
        StiffenerBeam.Denotation = EavesStiffenerCleatName
        StiffenerBeam.Note = EavesStiffenerCleatOthers
        If Not EavesStiffenerCleatCommodity = "" Then StiffenerBeam.ItemNumber = EavesStiffenerCleatCommodity
        ResultObjects.Add(StiffenerBeam)

        ' Flange width is used later to place the bottom cleat outside the stiffener flange.
        Dim StiffenerWidth As Double = StiffenerBeam.getProfType.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ISTRAIGHT_PROF_FLANGE_WIDTH)
        Dim FlangeHole As AstSTEELAUTOMATIONLib.BoltHoleDefinition

        StiffenerBeamCS.setFrom(BeamCS)

        BoltsNormal.setFrom(StiffenerBeamCS.YAxis)
        BoltsNormal.Normalize()
        Dim EavesBolt As AstSTEELAUTOMATIONLib.Bolt
        ' Turned SRS places the bolt origin FlangeHoleDist along Y and passes FlangeHolePitch with
        ' counts 2 and 1; otherwise a fixed 55 offset is used with spacing 40 and counts 1 and 2.
        If IsSRS AndAlso UseTurnedSRS Then
            BoltsNormal.Multiply(EavesBraceData.FlangeHoleDist)
            BoltsPos.setFrom(StiffenerBeamCS.Origin)
            BoltsPos.Add(BoltsNormal)
            StiffenerBeamCS.Origin = BoltsPos
            EavesBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, EavesBraceData.FlangeHolePitch, 0, 2, 1, EavesBraceData.FlangeBoltsDiameter, StiffenerBeamCS)
        Else
            BoltsNormal.Multiply(55)
            BoltsPos.setFrom(StiffenerBeamCS.Origin)
            BoltsPos.Add(BoltsNormal)
            StiffenerBeamCS.Origin = BoltsPos
            EavesBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 40, 1, 2, EavesBraceData.FlangeBoltsDiameter, StiffenerBeamCS)
        End If

        EavesBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLE_CREATE
        EavesBolt.BoltSet = BoltsAssembly
        EavesBolt.SetHoleTolerance(2, True)
        ' One bolt group passes through the stiffener, the eaves beam and the hanger cleat.
        Dim BoltsArr As AstSTEELAUTOMATIONLib.AstObjectsArr = ThisJoint.CreateObjectsArray
        BoltsArr.Add(StiffenerBeam)
        BoltsArr.Add(EavesBeam)
        BoltsArr.Add(HangerCleat)
        EavesBolt.Connect(BoltsArr, AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLE_CREATE)
        ResultObjects.Add(EavesBolt)

        ' Oval holes 24 long in the Y direction are put into the stiffener; HoleOffset shifts the
        ' slot relative to the bolt.
        FlangeHole = ThisJoint.CreateBoltHoleParameter
        FlangeHole.HoleType = AstSTEELAUTOMATIONLib.eHoleType.ASTOVALHOLE
        FlangeHole.HoleSlotLength = 24
        FlangeHole.HoleTolerance = 2
        FlangeHole.HoleDirection = AstSTEELAUTOMATIONLib.eAxisDirection.ASTDIRECTION_Y
        If IsSRS AndAlso UseTurnedSRS Then
            ' Example: FlangeHoleDist 80, thickness 2 and PPOffset 0 give 59 - 78 = -19.
            FlangeHole.HoleOffset = (59) - (EavesBraceData.FlangeHoleDist - EavesBraceData.EavesBeamThickness - PPOffset)
            EavesBolt.ChangeHole(StiffenerBeam, FlangeHole)
        ElseIf IsSRS AndAlso Not UseTurnedSRS Then
            ' Example: thickness 2 and PPOffset 0 give 31 - 35 = -4.
            FlangeHole.HoleOffset = (29 + EavesBraceData.EavesBeamThickness + PPOffset) - 35
            EavesBolt.ChangeHole(StiffenerBeam, FlangeHole)
        Else
            ' The plain case subtracts FlangeHoleDist; it also gives the hanger cleat its own oval
            ' hole, 25 long, with no offset set.
            FlangeHole.HoleOffset = (29 + EavesBraceData.EavesBeamThickness + PPOffset) - EavesBraceData.FlangeHoleDist
            EavesBolt.ChangeHole(StiffenerBeam, FlangeHole)
            FlangeHole = ThisJoint.CreateBoltHoleParameter
            FlangeHole.HoleType = AstSTEELAUTOMATIONLib.eHoleType.ASTOVALHOLE
            FlangeHole.HoleDirection = AstSTEELAUTOMATIONLib.eAxisDirection.ASTDIRECTION_Y
            FlangeHole.HoleSlotLength = 25
            FlangeHole.HoleTolerance = 2
            EavesBolt.ChangeHole(HangerCleat, FlangeHole)
        End If

        ' The role is built even when no bottom cleat is created.
        m_EavesBraceCleatRole = ConstructionHelpers.ConstructRole(EavesBraceCleatRoleName & "#3" & m_RailCount & m_RowCount, AstSTEELAUTOMATIONLib.eClassType.ACAD_OBJ_ISTRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_EavesBraceCleatRole)
        Dim RailListingBeamsArr As AstSTEELAUTOMATIONLib.AstObjectsArr = ThisJoint.CreateObjectsArray

        If EavesBraceCleat Then
            ' Cleat base point: the gauge midpoint, moved out by thickness + PPOffset +
            ' StiffenerWidth so it lies beyond the stiffener flange.
            BoltsPos.setFrom(BeamCS.Origin)
            BoltsNormal.setFrom(BeamCS.ZAxis)
            BoltsNormal.Normalize()
            BoltsNormal.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
            BoltsPos.Add(BoltsNormal)
            BoltsNormal.setFrom(BeamCS.YAxis)
            BoltsNormal.Normalize()
            BoltsNormal.Multiply(EavesBraceData.EavesBeamThickness + PPOffset + StiffenerWidth)
            BoltsPos.Add(BoltsNormal)
            BoltsNormal.setFrom(BeamCS.XAxis)
            BoltsNormal.Normalize()
            ' The shift along X is SetoutDistance + BottomCleatThickness; without change of hand
            ' the shift is negated and the frame turned a further half turn about Y, mirroring the
            ' cleat.
            BoltsNormal.Multiply(EavesBraceData.SetoutDistance + EavesBraceData.BottomCleatThickness)
            StiffenerBeamCS.setFrom(BeamCS)
            StiffenerBeamCS.RotateCSAroundY(-Math.PI / 2)
            If Not EavesBraceCleatChangeHand Then
                BoltsNormal.Multiply(-1)
                StiffenerBeamCS.RotateCSAroundY(Math.PI)
            End If
            BoltsPos.Add(BoltsNormal)
            StiffenerBeamPos1.setFrom(BoltsPos)
            StiffenerBeamPos2.setFrom(BoltsPos)
            BoltsNormal.setFrom(BeamCS.ZAxis)
            BoltsNormal.Normalize()
            ' Half of BottomCleatLength is applied each way along Z, with the sign swapped by hand
            ' so the start and end points change places.
            If EavesBraceCleatChangeHand Then
                BoltsNormal.Multiply(EavesBraceData.BottomCleatLength / -2)
            Else
                BoltsNormal.Multiply(EavesBraceData.BottomCleatLength / 2)
            End If
            StiffenerBeamPos2.Add(BoltsNormal)
            BoltsNormal.Multiply(-1)
            StiffenerBeamPos1.Add(BoltsNormal)

            Dim BottomCleatBeam As AstSTEELAUTOMATIONLib.StraightBeam =
                ThisJoint.CreateStraightBeam(EavesBraceData.BottomCleatClassName,
                                             EavesBraceData.BottomCleatSectionName,
                                             m_EavesBraceCleatRole,
                                             StiffenerBeamPos1, StiffenerBeamPos2, StiffenerBeamCS)
            BottomCleatBeam.refAxis = AstSTEELAUTOMATIONLib.eProfRefAxis.ISTRAIGHT_BEAM_FLANGE
            BottomCleatBeam.Material = EavesBraceCleatMaterial
            BottomCleatBeam.Coating = EavesBraceCleatCoating
            BottomCleatBeam.Denotation = EavesBraceCleatName
            BottomCleatBeam.Note = EavesBraceCleatOthers
            If Not EavesBraceCleatCommodity = "" Then BottomCleatBeam.ItemNumber = EavesBraceCleatCommodity
            ' The cleat is stored in m_EavesBraceCleats, not ResultObjects, and is added to the
            ' web bolt connection.
            m_EavesBraceCleats.Add(BottomCleatBeam)
            RailListingBeamsArr.Add(BottomCleatBeam)
        End If

        ' Web bolt frame: origin at the gauge midpoint on the BeamCS origin plane, turned a
        ' quarter turn about X.
        BoltsPos.setFrom(BeamCS.Origin)
        BoltsNormal.setFrom(BeamCS.ZAxis)
        BoltsNormal.Normalize()
        BoltsNormal.Multiply(EavesBraceData.EavesBeamGaugeLine1 + EavesBraceData.EavesBeamGaugeLine2 / 2)
        BoltsPos.Add(BoltsNormal)
        StiffenerBeamCS.setFrom(BeamCS)
        StiffenerBeamCS.Origin = BoltsPos
        StiffenerBeamCS.RotateCSAroundX(Math.PI / 2)

        ' The "#101" suffix carries no rail or row count, so every call uses the same role name.
        Dim WebBoltsRole As AstSTEELAUTOMATIONLib.Role = ConstructionHelpers.ConstructRole(BoltsModelRoleName & "#101", AstSTEELAUTOMATIONLib.eClassType.ACAD_OBJ_IBOLT, False)
        RoofAntiSagBase1.EnableBoltAttributes(WebBoltsRole)
        WebBoltsRole.Attribute(AstSTEELAUTOMATIONLib.eAttributeCodes.ABA_BOLT_HOLETOL) = 0
        Dim BoltDescription As String
        ' Countersunk bolts get the "CSK" description and also pass through the packing plate.
        If CounterSunkBolts Then
            BoltDescription = "CSK"
            RailListingBeamsArr.Add(Packingplate)
        Else
            BoltDescription = BoltsType
        End If
        ' Two bolts spaced EavesBeamGaugeLine2 about the midpoint frame.
        Dim FrontBolt As AstSTEELAUTOMATIONLib.Bolt = ThisJoint.CreateBoltInfinitMid(WebBoltsRole, BoltsGrade, BoltDescription, 0, EavesBraceData.EavesBeamGaugeLine2, 1, 2, EavesBraceData.WebBoltsDiameter, StiffenerBeamCS)
        FrontBolt.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLE_CREATE
        FrontBolt.BoltSet = BoltsAssembly
        FrontBolt.SetHoleTolerance(2, True)
        ResultObjects.Add(FrontBolt)

        ' Connected parts in order: bottom cleat if built, packing plate if countersunk,
        ' stiffener, eaves beam.
        RailListingBeamsArr.Add(StiffenerBeam)
        RailListingBeamsArr.Add(EavesBeam)
        FrontBolt.Connect(RailListingBeamsArr, AstSTEELAUTOMATIONLib.eAssembleLocation.ASSEMBLE_CREATE)
        If CounterSunkBolts Then
            Dim WebHole As AstSTEELAUTOMATIONLib.BoltHoleDefinition
            WebHole = ThisJoint.CreateBoltHoleParameter
            ' The tolerance is the difference in diameters, so the plate hole ends up
            ' PackingPlateHoleDia; for example 22 - 16 = 6.
            WebHole.HoleTolerance = EavesBraceData.PackingPlateHoleDia - EavesBraceData.WebBoltsDiameter
            FrontBolt.ChangeHole(Packingplate, WebHole)

            ' The same hole definition is changed to a countersunk hole for the eaves beam, with
            ' head diameter twice the bolt (16 gives 32), depth 7 and a 90° angle.
            WebHole.HoleType = AstSTEELAUTOMATIONLib.eHoleType.ASTSUNKHOLE
            WebHole.HoleTolerance = 2
            WebHole.HoleHeadDiameter = EavesBraceData.WebBoltsDiameter * 2
            WebHole.HoleSunkDepth = 7
            WebHole.HoleAlpha_e = 90
            FrontBolt.ChangeHole(EavesBeam, WebHole)
        End If

    End Sub
End Class
