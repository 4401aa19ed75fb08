' Builds one cold-rolled strut between a pair of adjacent side rails, together with its end
' cleats, optional packing plates, bolts, end shortenings and a weld. The working coordinate
' system is SystemCS with its origin moved along X by settingOut. A line along its Y axis is
' intersected first with the lower-indexed rail and then with the next one, and every later part
' is placed from the two fixing points this gives. Flange checks choose how the strut meets each
' rail web, and on C sections a packing plate of thickness 6 may shift a fixing point at the first
' or last rail pair. Bolts are shared between calls through m_StrutFixingBolts, SideRailFlushWeb
' is rewritten when no flush plate is made, and each created object goes into ResultObjects.
Imports System.IO
Imports Microsoft.VisualBasic
Imports ASBaseLibrary
Imports System.Math
Imports ASBaseLibrary.ConstructionHelpers
Imports ASBaseLibrary.SideAntiSagBase2
Imports DSCGEOMCOMLib.PH_cls
Imports AstSTEELAUTOMATIONLib
Imports AstSTEELAUTOMATIONLib.eEndType
Imports AstSTEELAUTOMATIONLib.eEquivalenceCode
Imports AstSTEELAUTOMATIONLib.eProfCommonData
Imports AstSTEELAUTOMATIONLib.ePointLocation
Imports AstSTEELAUTOMATIONLib.eMirrorFace
Imports AstSTEELAUTOMATIONLib.eProfGeomData
Imports AstSTEELAUTOMATIONLib.eRefSteeredAxis
Imports AstSTEELAUTOMATIONLib.eRotate
Imports AstSTEELAUTOMATIONLib.eSide
Imports AstSTEELAUTOMATIONLib.eSymbolObjectTag
Imports AstSTEELAUTOMATIONLib.eUnion
Imports AstSTEELAUTOMATIONLib.eWeldSeam
Imports AstSTEELAUTOMATIONLib.eProfRefAxis

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' Rails are taken as SideRails(m_RailCount) and SideRails(m_RailCount + 1);
    ''' CancelRuleException is thrown when the strut line misses either rail.
    ''' </summary>
    Private Sub CreateTalvedexRCR(settingOut As Double, strutData As ColdRolledStrut)
        Const packingPlateThickness As Double = 6
        ' These two flags steer bolt orientation, the strut end points and the shortening planes;
        ' both are recomputed from CheckRailFlange below.
        Dim railWebContactLeftSide As Boolean = False, railWebContactRightSide As Boolean = True

        ' The origin moves settingOut along the normalized X axis, e.g. settingOut 1500 shifts
        ' every part 1500 along X; only the origin changes, so the axes still match SystemCS.
        Dim pCurrentCs3d As New CS3d
        pCurrentCs3d.setFrom(SystemCS)
        Dim pVector3d As New Vector3d
        Dim pOrigin As New Point3d
        pVector3d.setFrom(pCurrentCs3d.XAxis)
        pVector3d.Normalize()
        pVector3d.Multiply(settingOut)
        pOrigin.setFrom(pCurrentCs3d.Origin)
        pOrigin.Add(pVector3d)
        pCurrentCs3d.Origin = pOrigin

        '### GET RAIL POSITION '### 
        Dim RailPositionLeft As New Point3d
        Dim RailPositionRight As New Point3d
        Dim RailAxis As Axis
        ' Start point lies far out on local Y (999999) at height Height - GaugeLine1 -
        ' GaugeLine2/2, e.g. 200 - 50 - 35 = 115; the Y-axis line through it is what gets
        ' intersected with the rails.
        RailPositionLeft.Create(0, 999999, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
        RailPositionLeft.TransformBy(pCurrentCs3d.Matrix3d)
        RailAxis = New Axis(pCurrentCs3d.YAxis, RailPositionLeft)
        Dim pRailLeft As StraightBeam = SideRails(m_RailCount)
        Dim pRailRight As StraightBeam = SideRails(m_RailCount + 1)

        Dim railThicknessLeft As Double = GetRailThickness(pRailLeft, ManufacturerName)
        Dim railThicknessRight As Double = GetRailThickness(pRailRight, ManufacturerName)
        Dim pointInBetween = New Point3d
        ' The axis is re-anchored at the left intersection along the same Y direction, so the
        ' right point lies on the same line at equal height and X.
        If Not RailAxis.IntersectWithBeam(pRailLeft, pointInBetween, 0, True, False) Then
            Throw New CancelRuleException
        End If
        RailPositionLeft.setFrom(pointInBetween)

        RailAxis = New Axis(pCurrentCs3d.YAxis, RailPositionLeft)
        If Not RailAxis.IntersectWithBeam(pRailRight, pointInBetween, 0, True, False) Then
            Throw New CancelRuleException
        End If
        RailPositionRight.setFrom(pointInBetween)

        '### CHECK IF THERE IS ENOUGH ROOM FOR THE COLD ROLLED SECTION
        If Not (CheckRailFlange(pCurrentCs3d, pRailLeft, RailPositionRight, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3)) Then
            railWebContactLeftSide = True
        End If
        If (CheckRailFlange(pCurrentCs3d, pRailRight, RailPositionLeft, RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2 - 3, 3)) Then
            railWebContactRightSide = False
        End If

        '### CREATES WEB CLEATS '### 
        Dim PlatePosition1 = New Point3d
        Dim PlatePosition2 = New Point3d
        Dim PlateCS As New CS3d
        Dim PackingPlateFirstRailCreated As Boolean = False
        Dim PackingPlateSecondRailCreated As Boolean = False
        Dim countersunkBoltRole As Role = ConstructRole("Bolt#99", CType(406, eClassType), False)
        EnableBoltAttributes(countersunkBoltRole)
        Dim pPackingPlate As StraightBeam
        ' Packing plate only on the first rail pair of a C section with flush Both or Bottom; if
        ' the flange check at strut height passes, no plate is made and the setting is downgraded
        ' (Both to Top, Bottom to None), which the last-pair block then sees, e.g. with two rails
        ' both blocks run in one call.
        If m_RailCount = 0 AndAlso IsCSection Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Bottom" Then
                If CheckRailFlange(pCurrentCs3d, pRailLeft, RailPositionRight, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Top"
                    ElseIf SideRailFlushWeb = "Bottom" Then
                        SideRailFlushWeb = "None"
                    End If
                Else
                    ' The left fixing point moves 6 along +Y, so the cleat, bolt and strut placed
                    ' from RailPositionLeft later are all offset by the plate.
                    pVector3d.setFrom(pCurrentCs3d.YAxis)
                    pVector3d.Normalize()
                    pVector3d.Multiply(packingPlateThickness)
                    RailPositionLeft.Add(pVector3d)

                    PlatePosition1.setFrom(RailPositionLeft)
                    PlatePosition2.setFrom(RailPositionLeft)
                    pVector3d.setFrom(SystemCS.ZAxis)
                    pVector3d.Normalize()
                    ' Plate ends sit (GaugeLine2 + 60)/2 above and below the fixing point along
                    ' system Z, e.g. GaugeLine2 70 gives 65 each way and a plate 130 long; the
                    ' following -3 along Y centres the plate between rail and moved point.
                    pVector3d.Multiply((RailData.GaugeLine2 + 60) / 2)
                    PlatePosition1.Add(pVector3d)
                    pVector3d.Multiply(-1)
                    PlatePosition2.Add(pVector3d)
                    pVector3d.setFrom(pCurrentCs3d.YAxis)
                    pVector3d.Normalize()
                    pVector3d.Multiply(-packingPlateThickness / 2)
                    PlatePosition1.Add(pVector3d)
                    PlatePosition2.Add(pVector3d)

                    PlateCS.setFrom(pCurrentCs3d)
                    PlateCS.RotateCSAroundY(pi / 2)
                    PlateCS.RotateCSAroundX(pi / 2)
                    ' The second plate's role name repeats m_RowCount so the two plate roles stay
                    ' distinct.
                    m_PackingPlateRole = ConstructRole(PackingPlateRoleName & "#10" & m_RailCount & m_RowCount, eClassType.eStraightBeam, False)
                    EnableBeamAttributes(m_PackingPlateRole)
                    pPackingPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_PackingPlateRole, PlatePosition1, PlatePosition2, PlateCS)
                    pPackingPlate.Material = PackingPlateMaterial
                    pPackingPlate.Coating = PackingPlateCoating
                    pPackingPlate.Denotation = PackingPlateName
                    pPackingPlate.Note = PackingPlateOthers
                    If PackingPlateCommodity <> "" Then
                        pPackingPlate.ItemNumber = PackingPlateCommodity
                    End If
                    ResultObjects.Add(pPackingPlate)
                    PackingPlateFirstRailCreated = True
                End If
            End If
        End If

        Dim pPackingPlate2 As StraightBeam
        ' Mirror of the first-plate block for the last rail pair with flush Both or Top; an eaves
        ' beam with EavesHangerStrut is handled like a passing flange check, so no plate is made
        ' and the setting is downgraded (Both to Bottom, Top to None).
        If m_RailCount = (NumberOfRails - 2) AndAlso IsCSection Then
            If SideRailFlushWeb = "Both" OrElse SideRailFlushWeb = "Top" Then
                If (IsEavesBeam AndAlso EavesHangerStrut) OrElse (CheckRailFlange(pCurrentCs3d, pRailRight, RailPositionLeft, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3)) Then
                    If SideRailFlushWeb = "Both" Then
                        SideRailFlushWeb = "Bottom"
                    ElseIf SideRailFlushWeb = "Top" Then
                        SideRailFlushWeb = "None"
                    End If
                Else
                    ' Signs are opposite to the first plate: the right fixing point moves -6 along
                    ' Y and the plate centre comes back +3.
                    pVector3d.setFrom(pCurrentCs3d.YAxis)
                    pVector3d.Normalize()
                    pVector3d.Multiply(-packingPlateThickness)
                    RailPositionRight.Add(pVector3d)

                    PlatePosition1.setFrom(RailPositionRight)
                    PlatePosition2.setFrom(RailPositionRight)
                    pVector3d.setFrom(SystemCS.ZAxis)
                    pVector3d.Normalize()
                    pVector3d.Multiply((RailData.GaugeLine2 + 60) / 2)
                    PlatePosition1.Add(pVector3d)
                    pVector3d.Multiply(-1)
                    PlatePosition2.Add(pVector3d)

                    pVector3d.setFrom(pCurrentCs3d.YAxis)
                    pVector3d.Normalize()
                    pVector3d.Multiply(packingPlateThickness / 2)
                    PlatePosition1.Add(pVector3d)
                    PlatePosition2.Add(pVector3d)

                    PlateCS.setFrom(pCurrentCs3d)
                    PlateCS.RotateCSAroundY(pi / 2)
                    PlateCS.RotateCSAroundX(pi / 2)
                    m_PackingPlateRole = ConstructRole(PackingPlateRoleName & "#10" & m_RailCount & m_RowCount & m_RowCount, eClassType.eStraightBeam, False)
                    EnableBeamAttributes(m_PackingPlateRole)
                    pPackingPlate2 = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName,
                                                                      strutData.RidgeCleatSectionName, m_PackingPlateRole, PlatePosition1,
                                                                      PlatePosition2, PlateCS)
                    pPackingPlate2.Material = PackingPlateMaterial
                    pPackingPlate2.Coating = PackingPlateCoating
                    pPackingPlate2.Denotation = PackingPlateName
                    pPackingPlate2.Note = PackingPlateOthers
                    If PackingPlateCommodity <> "" Then
                        pPackingPlate2.ItemNumber = PackingPlateCommodity
                    End If
                    ResultObjects.Add(pPackingPlate2)
                    PackingPlateSecondRailCreated = True
                End If
            End If
        End If

        '### CREATES THE TWO END-CLEATS '### 
        PlatePosition1.setFrom(RailPositionLeft)
        ' The cleat is set back Cleat.Offset along -X and centred on the fixing point: +Lenght/2
        ' along Z gives one end, and the same vector times -2 gives the other, e.g. Lenght 100
        ' spans +50 to -50.
        pVector3d.setFrom(SystemCS.XAxis)
        pVector3d.Normalize()
        pVector3d.Multiply(strutData.Cleat.Offset * (-1))
        PlatePosition1.Add(pVector3d)
        pVector3d.setFrom(SystemCS.ZAxis)
        pVector3d.Normalize()
        pVector3d.Multiply(strutData.Cleat.Lenght / 2)
        PlatePosition1.Add(pVector3d)
        PlatePosition2.setFrom(PlatePosition1)
        pVector3d.Multiply(-2)
        PlatePosition2.Add(pVector3d)
        PlateCS.setFrom(pCurrentCs3d)
        PlateCS.RotateCSAroundZ(pi / 2)
        m_StrutEndCleatRole = ConstructRole(StrutEndCleatRoleName & "#5" & m_RailCount & m_RowCount, eClassType.eStraightBeam, False)
        EnableBeamAttributes(m_StrutEndCleatRole)
        Dim endCleat As StraightBeam = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, PlatePosition1, PlatePosition2, PlateCS)
        endCleat.refAxis = Abs_Y
        endCleat.Material = StrutEndCleatMaterial
        endCleat.Coating = StrutEndCleatCoating
        endCleat.Denotation = StrutEndCleatName
        endCleat.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            endCleat.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(endCleat)

        '### CREATES THE MAIN BOLTS '### 
        Dim mainBolt As Bolt
        Dim boltAssembly As AstObjectsArr = ThisJoint.CreateObjectsArray
        ' If an earlier call already stored a bolt for this row and rail (the second bolt below is
        ' stored at m_RailCount + 1), only the new end cleat is joined to it instead of making
        ' another bolt.
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then
            PlateCS.setFrom(pCurrentCs3d)
            PlateCS.RotateCSAroundX(pi / 2)
            PlateCS.Origin = RailPositionLeft
            ' The bolt CS sits on the left fixing point, turned about X; without left web contact
            ' it gets a further half turn about Y, reversing the bolt direction.
            If railWebContactLeftSide = False Then
                PlateCS.RotateCSAroundY(pi)
            End If

            ' With a packing plate the bolt is countersunk and also clamps the plate. The rail
            ' hole gets head diameter 2d and sunk depth (2d - d - 2)/2, e.g. d 12 gives 24 and 5.
            ' The plate hole becomes a clearance hole with tolerance 36 - d, which is 24 for d 12.
            If PackingPlateFirstRailCreated = True Then
                mainBolt = ThisJoint.CreateBoltInfinitMid(countersunkBoltRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, PlateCS)
                mainBolt.AssemblyLocation = AssembleOnFirst
                mainBolt.BoltSet = BoltsAssembly
                mainBolt.SetHoleTolerance(2, True)
                boltAssembly.Add(pPackingPlate)
                boltAssembly.Add(pRailLeft)
                boltAssembly.Add(endCleat)
                mainBolt.Connect(boltAssembly, AssembleOnFirst)
                Dim holeDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
                holeDef.HoleType = eHoleType.eHTranslated
                holeDef.HoleTolerance = 2
                holeDef.HoleHeadDiameter = strutData.BoltDiameter * 2
                holeDef.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
                holeDef.HoleAlpha_e = 90
                mainBolt.ChangeHole(pRailLeft, holeDef)
                holeDef.HoleType = eHoleType.eHClearance
                holeDef.HoleTolerance = 36 - strutData.BoltDiameter
                mainBolt.ChangeHole(pPackingPlate, holeDef)
            Else
                mainBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, PlateCS)
                mainBolt.AssemblyLocation = AssembleOnFirst
                mainBolt.BoltSet = BoltsAssembly
                mainBolt.SetHoleTolerance(2, True)
                boltAssembly.Add(pRailLeft)
                boltAssembly.Add(endCleat)
                mainBolt.Connect(boltAssembly, AssembleOnFirst)
            End If
            ResultObjects.Add(mainBolt)
            ' Stored so a later call for the same row and rail reuses this bolt.
            m_StrutFixingBolts(m_RowCount, m_RailCount) = mainBolt
        Else
            mainBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            boltAssembly.Add(endCleat)
            mainBolt.Connect(boltAssembly, AssembleOnFirst)
        End If
        ' Role rebuilt with a repeated m_RowCount so the other end cleat gets its own role name.
        m_StrutEndCleatRole = ConstructRole(StrutEndCleatRoleName & "#5" & m_RailCount & m_RowCount & m_RowCount, eClassType.eStraightBeam, False)
        EnableBeamAttributes(m_StrutEndCleatRole)

        '### CREATES THE OTHER END-CLEATS '### 
        Dim railPlane As New planeClass
        railPlane.CreateFromPointAndNormal(RailPositionRight, pCurrentCs3d.YAxis)

        ' Both cleat ends are projected along Y onto the right rail's plane, so the other cleat
        ' keeps the first one's X offset and Z span.
        PlatePosition1.orthoProject(railPlane)
        PlatePosition2.orthoProject(railPlane)
        PlateCS.setFrom(pCurrentCs3d)
        ' The half turn about Z, the quarter turn back about X and the swapped end points mirror
        ' the first cleat for the opposite rail.
        PlateCS.RotateCSAroundZ(pi)
        PlateCS.RotateCSAroundX(-(pi / 2))
        Dim otherEndCleat As StraightBeam = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole, PlatePosition2, PlatePosition1, PlateCS)
        otherEndCleat.refAxis = Abs_Y
        otherEndCleat.Material = StrutEndCleatMaterial
        otherEndCleat.Coating = StrutEndCleatCoating
        otherEndCleat.Denotation = StrutEndCleatName
        otherEndCleat.Note = StrutEndCleatOthers
        If StrutEndCleatCommodity <> "" Then
            otherEndCleat.ItemNumber = StrutEndCleatCommodity
        End If
        ResultObjects.Add(otherEndCleat)

        '### CREATES THE SECOND MAIN BOLTS '### 
        PlateCS.setFrom(pCurrentCs3d)
        PlateCS.RotateCSAroundX(pi / 2)
        PlateCS.Origin = RailPositionRight

        ' The half turn here is about X and applies when the right side has web contact, the
        ' reverse of the left side's condition.
        If railWebContactRightSide = True Then
            PlateCS.RotateCSAroundX(pi)
        End If

        Dim mainBolt2 As Bolt
        ' This bolt is not looked up in the cache; it is created on every call and overwrites slot
        ' m_RailCount + 1, the slot the first-bolt check reads.
        If PackingPlateSecondRailCreated = True Then
            mainBolt2 = ThisJoint.CreateBoltInfinitMid(countersunkBoltRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, PlateCS)
            mainBolt2.AssemblyLocation = AssembleOnFirst
            mainBolt2.BoltSet = BoltsAssembly
            mainBolt2.SetHoleTolerance(2, True)
            ResultObjects.Add(mainBolt2)
            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = mainBolt2
            boltAssembly = ThisJoint.CreateObjectsArray
            boltAssembly.Add(otherEndCleat)
            boltAssembly.Add(pRailRight)
            boltAssembly.Add(pPackingPlate2)
            mainBolt2.Connect(boltAssembly, AssembleOnFirst)
            Dim holeDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
            holeDef.HoleType = eHoleType.eHTranslated
            holeDef.HoleTolerance = 2
            holeDef.HoleHeadDiameter = strutData.BoltDiameter * 2
            holeDef.HoleSunkDepth = (strutData.BoltDiameter * 2 - strutData.BoltDiameter - 2) / 2
            holeDef.HoleAlpha_e = 90
            mainBolt2.ChangeHole(pRailRight, holeDef)
            holeDef.HoleType = eHoleType.eHClearance
            holeDef.HoleTolerance = 36 - strutData.BoltDiameter
            mainBolt2.ChangeHole(pPackingPlate2, holeDef)
        Else
            mainBolt2 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, PlateCS)
            mainBolt2.AssemblyLocation = AssembleOnFirst
            mainBolt2.BoltSet = BoltsAssembly
            mainBolt2.SetHoleTolerance(2, True)
            ResultObjects.Add(mainBolt2)
            m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = mainBolt2
            boltAssembly = ThisJoint.CreateObjectsArray
            boltAssembly.Add(otherEndCleat)
            boltAssembly.Add(pRailRight)
            mainBolt2.Connect(boltAssembly, AssembleOnFirst)
        End If

        ' LSecondDim of the cleat profile serves as the cleat thickness that pulls the strut start
        ' back toward the fixing point.
        Dim endCleatThickness As Double = endCleat.getProfType.getGeometricalData(LSecondDim)

        '#### GET THE QUOTE BETWEEN THE TWO PURLIN -STRUT ENDS
        PlatePosition1.setFrom(RailPositionLeft)
        pVector3d.setFrom(pCurrentCs3d.XAxis)
        pVector3d.Normalize()
        pVector3d.Multiply(strutData.Cleat.Offset - endCleatThickness)
        pVector3d.Multiply(-1)
        PlatePosition1.Add(pVector3d)
        '##### INCLUDE THE GAP BETWEEN THE END CLEAT AND THE RAIL AXIS IF ENABLED
        If railWebContactLeftSide = True Then
            pVector3d.setFrom(pCurrentCs3d.YAxis)
            pVector3d.Normalize()
            If PackingPlateFirstRailCreated = True Then
                pVector3d.Multiply(-railThicknessLeft - packingPlateThickness)
            Else
                pVector3d.Multiply(-railThicknessLeft)
            End If

            PlatePosition1.Add(pVector3d)
            railWebContactLeftSide = True
        End If

        ' The end point is the start projected onto the right rail plane, pushed out along +Y by
        ' rail and plate thickness when the right side has web contact.
        railPlane.CreateFromPointAndNormal(RailPositionRight, pCurrentCs3d.YAxis)
        PlatePosition2.setFrom(PlatePosition1)
        PlatePosition2.orthoProject(railPlane)

        If railWebContactRightSide = True Then
            pVector3d.setFrom(pCurrentCs3d.YAxis)
            pVector3d.Normalize()
            If PackingPlateSecondRailCreated = True Then
                pVector3d.Multiply(railThicknessRight + packingPlateThickness)
            Else
                pVector3d.Multiply(railThicknessRight)
            End If
            PlatePosition2.Add(pVector3d)
        End If
        PlateCS.setFrom(pCurrentCs3d)
        PlateCS.RotateCSAroundZ(pi / 2)
        m_HCSRole = ConstructRole(RCRRoleName & "#8" & m_RailCount & m_RowCount, eClassType.eStraightBeam, False)
        EnableBeamAttributes(m_HCSRole)
        Dim [strut] As StraightBeam = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_HCSRole, PlatePosition1, PlatePosition2, PlateCS)
        [strut].refAxis = strutData.Cleat.RefAxis
        [strut].Material = RCRMaterial
        [strut].Coating = RCRCoating
        [strut].Denotation = RCRName
        [strut].Note = RCROthers
        If RCRCommodity <> "" Then
            [strut].ItemNumber = RCRCommodity
        End If
        ' Only the strut is made a main part with assembly and prefix; cleats and plates get
        ' material, coating, name and note.
        [strut].Assembly = LotOrPhase
        [strut].IsMainPart = True
        [strut].MainPartPrefix = RCRPrefix

        ResultObjects.Add(strut)

        '##SET BEAM SHORTENINGS FOR STRUT
        pOrigin.setFrom(PlatePosition1)
        pVector3d.setFrom(pCurrentCs3d.YAxis)
        pVector3d.Normalize()
        If railWebContactLeftSide = True Then
            If PackingPlateFirstRailCreated = True Then
                pVector3d.Multiply(strutData.EndGap + railThicknessLeft + packingPlateThickness)
            Else
                pVector3d.Multiply(strutData.EndGap + railThicknessLeft)
            End If
        Else
            If PackingPlateFirstRailCreated = True Then
                pVector3d.Multiply(20 + packingPlateThickness)
            Else
                pVector3d.Multiply(20)
            End If

        End If


        pOrigin.Add(pVector3d)
        railPlane.CreateFromPointAndNormal(pOrigin, pCurrentCs3d.YAxis)
        Dim findShortening As BeamShortening = [strut].addBeamShortening(eStartBeam, railPlane)
        ResultObjects.Add(findShortening)

        pOrigin.setFrom(PlatePosition2)
        ' pVector3d still holds the scaled Y vector from the start cut, so normalizing it restores
        ' unit Y; this reuse breaks if anything changes pVector3d in between.
        pVector3d.Normalize()
        If railWebContactRightSide = True Then
            If PackingPlateSecondRailCreated = True Then
                pVector3d.Multiply(-strutData.EndGap - railThicknessRight - packingPlateThickness)
            Else
                pVector3d.Multiply(-strutData.EndGap - railThicknessRight)
            End If
        Else
            If PackingPlateSecondRailCreated = True Then
                pVector3d.Multiply(-20 - packingPlateThickness)
            Else
                pVector3d.Multiply(-20)
            End If
        End If

        pOrigin.Add(pVector3d)
        railPlane.CreateFromPointAndNormal(pOrigin, pCurrentCs3d.YAxis)
        findShortening = [strut].addBeamShortening(eEndBeam, railPlane)
        ResultObjects.Add(findShortening)

        '### CREATES THE UPPER AND LOWER WELD ON THE END CLEAT'### 
        Dim weldPosition As Point3d = New Point3d
        weldPosition.setFrom(pOrigin)
        Dim WeldingElements As AstObjectsArr = ThisJoint.CreateObjectsArray
        WeldingElements.Add(endCleat)
        WeldingElements.Add([strut])
        WeldingElements.Add(otherEndCleat)
        PlateCS.setFrom(pCurrentCs3d)
        PlateCS.Origin = weldPosition
        Dim VerticalWeld As Weld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, weldPosition, PlateCS)
        VerticalWeld.AssemblyLocation = AssembleOnSecond
        VerticalWeld.ChangeSeamType(eWeld_Main_flg, UpperWeldType, UpperWeldSurfaceShape,
                                    UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        VerticalWeld.ChangeSeamType(eWeld_Section_married_flg, LowerWeldType, LowerWeldSurfaceShape,
                                    LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
        VerticalWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        VerticalWeld.Connect(WeldingElements, AssembleOnSecond)
        ResultObjects.Add(VerticalWeld)
    End Sub
End Class
