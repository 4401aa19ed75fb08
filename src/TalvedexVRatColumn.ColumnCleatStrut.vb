' Builds one cold-rolled strut between two side rails, or between the top rail and the eaves beam,
' next to the supporting column. It then adds a pair of cleat channels against the column, bolts
' each cleat to the column and welds both cleats to the strut. All positions derive from a copy of
' m_SystemCS moved along its X axis by the setting-out distance. VRatColumnChangeHanding chooses
' the right or left rail set and flips offset signs and the start/end order of each created beam.
' Every intersection that misses throws CancelRuleException, which stops the sub at that point.
' Each beam, shortening, bolt, hole and weld created is appended to m_ResultObjects.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DSCGEOMCOMLib
Imports DSCPROFILESACCESSCOMLib
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports ASBaseLibrary.ConstructionHelpers

Partial Public Class TalvedexVRatColumn
    Inherits VCRAtColumnBase1

    ''' <summary>
    ''' Places the strut at settingOut along the system X axis. strutData supplies the strut and
    ''' cleat sections and the bolt diameter. When IsEavesStrut is set, the strut runs from the last
    ''' rail to the eaves beam; otherwise it runs from rail m_RailCount to rail m_RailCount + 1, so
    ''' that index plus one must exist in the chosen array.
    ''' </summary>
    Private Sub CreateColumnCleatStrut(settingOut As Double, strutData As ColdRolledStrut, Optional IsEavesStrut As Boolean = False)

        Dim rails As AstObjectsArr
        Dim eavesBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim railCount As Integer

        ' Select the requied rail array and the start position based on the type of the Eaves Beam
        If (VRatColumnChangeHanding) Then
            ' The handed case works on the right-hand eaves beam and rails, and the unhanded case
            ' on the left-hand ones.
            eavesBeam = Me.m_RightEavesBeam
            rails = Me.m_RightSideRails
            railCount = NumberOfRightRails
        Else
            eavesBeam = Me.m_LeftEavesBeam
            rails = Me.m_LeftSideRails
            railCount = NumberOfLeftRails
        End If
        Dim firstMember As AstSTEELAUTOMATIONLib.StraightBeam
        Dim secondMember As AstSTEELAUTOMATIONLib.StraightBeam

        'determine the gap
        Dim gapSize As Double

        If VRatColumnFixingFace = "Narrow" Then
            gapSize = 70
        Else
            gapSize = 70
        End If
        ' Negating the gap moves the strut line to the other side of settingOut. With settingOut
        ' 500, the origin shifts 430 along X unhanded and 570 when handed.
        If VRatColumnChangeHanding Then gapSize *= -1
        'get the rp
        Dim rp As New CS3d
        rp.setFrom(m_SystemCS)

        Dim dummyvec As New Vector3d
        Dim dummypoint As New Point3d
        dummyvec.setFrom(rp.XAxis)
        dummyvec.Normalize()
        ' The rp origin is moved by settingOut - gapSize along the normalised X axis, so rp
        ' defines the strut's vertical plane.
        dummyvec.Multiply(settingOut - gapSize)
        dummypoint.setFrom(rp.Origin)
        dummypoint.Add(dummyvec)
        rp.Origin = dummypoint

        If IsEavesStrut Then
            ' The eaves strut starts at the highest-index rail, railCount - 1.
            firstMember = DirectCast(rails.Item(railCount - 1), AstSTEELAUTOMATIONLib.StraightBeam)
            secondMember = eavesBeam
        Else
            firstMember = DirectCast(rails.Item(m_RailCount), AstSTEELAUTOMATIONLib.StraightBeam)
            secondMember = DirectCast(rails.Item(m_RailCount + 1), AstSTEELAUTOMATIONLib.StraightBeam)
        End If

        'find the strut ends on the two rails
        Dim firstPoint As New Point3d
        Dim secondPoint As New Point3d
        ' The local Y of 999999 puts the start far out, so a line along rp.YAxis crosses the rails
        ' from outside. The Z value sets the height on the rail: with GaugeLine1 40, GaugeLine2 60
        ' and Height 170 it is 40 + 60 - 85 = 15. The point is then mapped from rp to world
        ' coordinates.
        firstPoint.Create(0, 999999, Me.m_RailData.GaugeLine1 + Me.m_RailData.GaugeLine2 - Me.m_RailData.Height / 2)
        firstPoint.TransformBy(rp.Matrix3d)
        Dim railAxis As New Axis(rp.YAxis, firstPoint)
        Dim hitPoint As New Point3d
        ' hitPoint receives the point where the line meets the first member; a miss cancels the
        ' rule.
        If Not railAxis.IntersectWithBeam(firstMember, hitPoint, eBodyContext.eNormal, True, False) Then
            Throw New CancelRuleException
        End If
        firstPoint.setFrom(hitPoint)
        ' The second line starts at the first hit and keeps the same direction, so both hits lie
        ' on one line parallel to rp.YAxis.
        If Not (New Axis(rp.YAxis, firstPoint)).IntersectWithBeam(secondMember, hitPoint, eBodyContext.eNormal, True, False) Then
            Throw New CancelRuleException
        End If
        secondPoint.setFrom(hitPoint)
        dummyvec.setFrom(rp.ZAxis)
        dummyvec.Normalize()
        ' Both end points drop by half of GaugeLine2 along Z, which is -30 for a GaugeLine2 of 60.
        dummyvec.Multiply(Me.m_RailData.GaugeLine2 / -2)
        firstPoint.Add(dummyvec)
        secondPoint.Add(dummyvec)

        Dim rpPoint As New Point3d
        Dim rpo As New Point3d
        Dim insdata As New CS3d
        ' rpPoint becomes the strut end on the first member; rpo becomes the end on the second.
        rpPoint.setFrom(firstPoint)
        dummyvec.setFrom(rp.ZAxis)
        dummyvec.Normalize()
        ' Example: -30 - 40 + 170 = 100 along Z from firstPoint, with the same rail data as
        ' above.
        dummyvec.Multiply(Me.m_RailData.GaugeLine2 / -2 - Me.m_RailData.GaugeLine1 + Me.m_RailData.Height)
        rpPoint.Add(dummyvec)
        Dim plane3d As New planeClass
        ' A plane through secondPoint with its normal along rp.YAxis fixes the Y station of the
        ' strut's far end.
        plane3d.CreateFromPointAndNormal(secondPoint, rp.YAxis)
        rpo.setFrom(rpPoint)
        ' Projecting onto the plane through secondPoint, normal to Y, keeps the strut parallel to
        ' rp.YAxis.
        rpo.orthoProject(plane3d)
        insdata.setFrom(rp)
        ' The section's insertion CS is rp turned a quarter turn about its Z axis, so the profile
        ' sits square to the strut run.
        insdata.RotateCSAroundZ(Math.PI / 2)

        'create the strut
        Dim strutBeam As AstSTEELAUTOMATIONLib.StraightBeam
        Dim strutRole As Role
        If VRatColumnFixingFace = "Wide" Then
            ' Appending m_RailCount gives each rail bay its own role name. The Wide face uses the
            ' PJR role and settings; every other face value uses the HCS ones.
            Me.m_PJRRole = ConstructionHelpers.ConstructRole(PJRRoleName & "#4" & m_RailCount, eClassType.eIStraightBeam, False)
            ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(Me.m_PJRRole)
            strutRole = Me.m_PJRRole
        Else
            Me.m_HCSRole = ConstructionHelpers.ConstructRole(HCSRoleName & "#5" & m_RailCount, eClassType.eIStraightBeam, False)
            ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(Me.m_HCSRole)
            strutRole = Me.m_HCSRole
        End If
        ' Start and end swap with handing, so the end on firstMember is eBEFrom
        ' normally and eBETo when handed. The flange shifts and shortenings below rely on this
        ' pairing.
        If VRatColumnChangeHanding Then
            strutBeam = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, strutRole, rpo, rpPoint, insdata)
        Else
            strutBeam = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, strutRole, rpPoint, rpo, insdata)
        End If
        strutBeam.refAxis = eProfRefAxis.eProfLeftTop
        If VRatColumnFixingFace = "Wide" Then
            strutBeam.Material = PJRMaterial
            strutBeam.Coating = PJRCoating
            strutBeam.Denotation = PJRName
            strutBeam.Note = PJROthers
            ' ItemNumber is set only for a non-empty commodity and otherwise keeps the value it
            ' was created with.
            If Not PJRCommodity = "" Then
                strutBeam.ItemNumber = PJRCommodity
            End If
            strutBeam.Assembly = LotOrPhase
            strutBeam.IsMainPart = True
            strutBeam.MainPartPrefix = PJRPrefix
        Else
            strutBeam.Material = HCSMaterial
            strutBeam.Coating = HCSCoating
            strutBeam.Denotation = HCSName
            strutBeam.Note = HCSOthers
            If Not HCSCommodity = "" Then
                strutBeam.ItemNumber = HCSCommodity
            End If
            strutBeam.Assembly = LotOrPhase
            strutBeam.IsMainPart = True
            strutBeam.MainPartPrefix = HCSPrefix
        End If
        m_ResultObjects.Add(strutBeam)

        Dim BeamShortening As AstSTEELAUTOMATIONLib.BeamShortening
        Dim firstCutPoint As New Point3d
        Dim secondCutPoint As New Point3d

        ' Points along -Y of the system CS, the direction used to cast from the second member's
        ' end back onto the first member.
        dummyvec.setFrom(m_SystemCS.YAxis)
        dummyvec.Multiply((-1))

        'intersect the beam with the CS at the rail at back of rail lip nearest to the column
        plane3d.CreateFromPointAndNormal(firstMember.getSysCSMid.Origin, m_SystemCS.XAxis)
        dummypoint.setFrom(secondPoint)
        dummypoint.orthoProject(plane3d)
        If Not (New Axis(dummyvec, dummypoint)).IntersectWithBeam(firstMember, firstCutPoint, eBodyContext.eTwinGeometry, True, False) Then
            Throw New CancelRuleException
        End If

        'project the end point to the rail back face
        plane3d.CreateFromPointAndNormal(secondPoint, m_SystemCS.XAxis)
        ' Projecting back to secondPoint's X plane keeps the cut point on the strut's own line.
        firstCutPoint.orthoProject(plane3d)

        'set the point back by the offset
        dummyvec.setFrom(m_SystemCS.YAxis)
        dummyvec.Normalize()
        ' Pulling firstCutPoint along +Y and secondCutPoint along -Y leaves a VRatColumnGap
        ' clearance at each rail.
        dummyvec.Multiply(VRatColumnGap)
        ' firstCutPoint and secondCutPoint are pulled by VRatColumnGap in opposite Y directions.
        firstCutPoint.Add(dummyvec)

        If IsEavesStrut Then
            ' The eaves end is cut at secondPoint itself, with no twin-geometry hit on the eaves
            ' beam.
            secondCutPoint.setFrom(secondPoint)
        Else
            ' For a rail-to-rail strut, firstPoint is projected onto the second rail's mid X
            ' station and cast along +Y onto its twin geometry. The result is then moved back to
            ' firstPoint's X plane.
            plane3d.CreateFromPointAndNormal(secondMember.getSysCSMid.Origin, m_SystemCS.XAxis)
            dummypoint.setFrom(firstPoint)
            dummypoint.orthoProject(plane3d)

            If Not (New Axis(m_SystemCS.YAxis, dummypoint)).IntersectWithBeam(secondMember, secondCutPoint, eBodyContext.eTwinGeometry, True, False) Then
                Throw New CancelRuleException
            End If

            plane3d.CreateFromPointAndNormal(firstPoint, m_SystemCS.XAxis)

            secondCutPoint.orthoProject(plane3d)
        End If

        dummyvec.setFrom(m_SystemCS.YAxis)
        dummyvec.Normalize()
        ' The negative gap pulls the second cut point back toward the first member.
        dummyvec.Multiply(-VRatColumnGap)
        secondCutPoint.Add(dummyvec)

        'Check to see if any of the flanges needs to be cut back - only on one side
        If VRatColumnChangeHanding Then
            ' The depth passed is Height - (GaugeLine2 / 2 + GaugeLine1) - 5, which is 170 - 70 -
            ' 5 = 95 with the example rail data. When CheckRailFlange returns False, the strut end
            ' on that member is moved by the member's thickness from GetRailThickness. The move is
            ' along -Y for the first member and +Y for the second. When handed, the first member's
            ' end is EndPoint, because the strut was created from rpo to rpPoint.
            If Not CheckRailFlange(rp, firstMember, secondPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                dummyvec.setFrom(m_SystemCS.YAxis)
                dummyvec.Normalize()
                dummyvec.Multiply(-ASBaseLibrary.SideAntiSagBase2.GetRailThickness(firstMember, m_ManufacturerName))
                dummypoint.setFrom(strutBeam.EndPoint)
                dummypoint.Add(dummyvec)
                strutBeam.EndPoint = dummypoint
            End If
            If Not CheckRailFlange(rp, secondMember, firstPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                dummyvec.setFrom(m_SystemCS.YAxis)
                dummyvec.Normalize()
                dummyvec.Multiply(ASBaseLibrary.SideAntiSagBase2.GetRailThickness(secondMember, m_ManufacturerName))
                dummypoint.setFrom(strutBeam.StartPoint)
                dummypoint.Add(dummyvec)
                strutBeam.StartPoint = dummypoint
            End If
            ' End points are moved before the shortenings are added. The cut planes are normal to
            ' rp.YAxis through firstCutPoint and secondCutPoint.
            plane3d.CreateFromPointAndNormal(firstCutPoint, rp.YAxis)
            ' Handed, the eBETo end is on the first member and is cut by the plane through
            ' firstCutPoint; eBEFrom is cut at secondCutPoint.
            BeamShortening = (strutBeam.addBeamShortening(eBeamEnd.eBETo, plane3d))
            m_ResultObjects.Add(BeamShortening)

            plane3d.CreateFromPointAndNormal(secondCutPoint, rp.YAxis)
            BeamShortening = (strutBeam.addBeamShortening(eBeamEnd.eBEFrom, plane3d))
            m_ResultObjects.Add(BeamShortening)
        Else
            ' The unhanded branch mirrors the handed one with StartPoint and EndPoint exchanged,
            ' and eBEFrom cut at firstCutPoint.
            If Not CheckRailFlange(rp, firstMember, secondPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                dummyvec.setFrom(m_SystemCS.YAxis)
                dummyvec.Normalize()
                dummyvec.Multiply(-ASBaseLibrary.SideAntiSagBase2.GetRailThickness(firstMember, m_ManufacturerName))
                dummypoint.setFrom(strutBeam.StartPoint)
                dummypoint.Add(dummyvec)
                strutBeam.StartPoint = dummypoint
            End If
            If Not CheckRailFlange(rp, secondMember, firstPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                dummyvec.setFrom(m_SystemCS.YAxis)
                dummyvec.Normalize()
                dummyvec.Multiply(ASBaseLibrary.SideAntiSagBase2.GetRailThickness(secondMember, m_ManufacturerName))
                dummypoint.setFrom(strutBeam.EndPoint)
                dummypoint.Add(dummyvec)
                strutBeam.EndPoint = dummypoint
            End If
            plane3d.CreateFromPointAndNormal(firstCutPoint, rp.YAxis)
            BeamShortening = (strutBeam.addBeamShortening(eBeamEnd.eBEFrom, plane3d))
            m_ResultObjects.Add(BeamShortening)

            plane3d.CreateFromPointAndNormal(secondCutPoint, rp.YAxis)
            BeamShortening = (strutBeam.addBeamShortening(eBeamEnd.eBETo, plane3d))
            m_ResultObjects.Add(BeamShortening)
        End If


        'Work out the point which intersects with the supporting column

        'Z is the vertical direction
        dummyvec.setFrom(m_SystemCS.Zaxis)
        ' A vertical line through firstCutPoint must hit the supporting column; the hit becomes
        ' the base point of the first cleat.
        If (New Axis(dummyvec, firstCutPoint)).IntersectWithBeam(m_SupportingColumn, hitPoint, eBodyContext.eNormal, True, False) = False Then _
        Throw New CancelRuleException
        rpPoint.setFrom(hitPoint)

        'object located 2mm in the X direction from the column
        dummyvec.setFrom(m_SystemCS.XAxis)
        dummyvec.Normalize()
        ' The cleat sits 2 along X off the hit point, on the side chosen by handing.
        If VRatColumnChangeHanding Then
            dummyvec.Multiply(2)
        Else
            dummyvec.Multiply(-2)
        End If


        rpPoint.Add(dummyvec)
        rpo.setFrom(rpPoint)

        dummyvec.setFrom(m_SystemCS.YAxis)
        dummyvec.Normalize()
        ' The first cleat runs 120 along +Y from its base point; the second cleat runs 120 along
        ' -Y.
        dummyvec.Multiply(120)
        rpo.Add(dummyvec)

        insdata.setFrom(rp)
        insdata.RotateCSAroundZ(Math.PI / 2)

        ' Both left and right cleat roles are built, but only the one matching the handing is
        ' passed to CreateStraightBeam.
        Me.m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#6" & m_RailCount, eClassType.eIStraightBeam, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(Me.m_LeftStrutEndCleatRole)
        Me.m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#7" & m_RailCount, eClassType.eIStraightBeam, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(Me.m_RightStrutEndCleatRole)

        Dim chanForCleat As AstSTEELAUTOMATIONLib.StraightBeam

        ' Swapping rpo and rpPoint with handing reverses the cleat's direction to match the
        ' mirrored layout.
        If VRatColumnChangeHanding Then
            chanForCleat = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, Me.m_RightStrutEndCleatRole, rpo, rpPoint, insdata)
        Else
            chanForCleat = (ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, Me.m_LeftStrutEndCleatRole, rpPoint, rpo, insdata))
        End If
        chanForCleat.refAxis = eProfRefAxis.eProfRightTop
        chanForCleat.Material = StrutEndCleatMaterial
        chanForCleat.Coating = StrutEndCleatCoating
        chanForCleat.Denotation = StrutEndCleatName
        chanForCleat.Note = StrutEndCleatOthers
        If Not StrutEndCleatCommodity = "" Then
            chanForCleat.ItemNumber = StrutEndCleatCommodity
        End If
        m_ResultObjects.Add(chanForCleat)

        'create another reference point
        insdata.setFrom(rp)

        'midpoint
        dummypoint = GeometryHelpers.RelativePoint(rpPoint, rpo, 0.5)
        ' The bolt origin is the cleat's mid-length point moved 38 along X, opposite in sign to
        ' the 2 offset, so the two offsets never point the same way.
        dummyvec.setFrom(m_SystemCS.XAxis)
        dummyvec.Normalize()
        If VRatColumnChangeHanding Then
            dummyvec.Multiply(-38)

        Else
            dummyvec.Multiply(38)
        End If
        dummypoint.Add(dummyvec)
        insdata.Origin = dummypoint

        Dim BoltToConnect As AstSTEELAUTOMATIONLib.Bolt
        ' This array holds the two parts the bolt joins: the column and the first cleat.
        Dim ObjectforCleats As AstObjectsArr = ThisJoint.CreateObjectsArray()
        BoltToConnect = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType,
                                             0, 60, 1, 2,
                                             strutData.BoltDiameter, insdata)


        ' The bolt group uses the same four pattern values (0, 60, 1, 2) that the optional column
        ' holes use below, so the holes line up with the bolts.
        BoltToConnect.AssemblyLocation = eAssembleLocation.eAssL_Sequence0
        BoltToConnect.BoltSet = BoltsAssembly
        ' The tolerance of 2.0 matches the BoltDiameter + 2 diameter used for the column holes.
        BoltToConnect.SetHoleTolerance(2.0, True)

        ObjectforCleats.Add(Me.m_SupportingColumn)
        ObjectforCleats.Add(chanForCleat)

        BoltToConnect.Connect(ObjectforCleats, eAssembleLocation.eAssL_Sequence0)

        m_ResultObjects.Add(BoltToConnect)

        'holes in column

        Dim holeRole As Role = ConstructionHelpers.ConstructRole("Hole#11", eClassType.eIHole, False)
        ' Column holes are added only when VRCCreateOppositeHolesOnColumn is set.
        If VRCCreateOppositeHolesOnColumn Then
            'offset the cs to drill through the column
            dummypoint.setFrom(insdata.Origin)
            ' The bolt origin is taken into system-local coordinates, and its local x is removed
            ' twice by the translation. This mirrors the CS across the system YZ plane: a local x
            ' of 36 gives a shift of -72, leaving x at -36.
            dummypoint.TransformBy(m_SystemCS.Matrix3d.Inverse)
            dummyvec.Create(dummypoint.x, 0, 0)
            dummyvec.Multiply(-2)
            insdata.TranslateCS(dummyvec)


            'the normal hole
            Dim HoleToSupportingColumn = Me.m_SupportingColumn.CreateHolePattern(holeRole, eHoleType.eBHole, ePatternArranger.eRectangular, strutData.BoltDiameter + 2, 0, insdata)
            ' The hole pattern repeats the bolt arrangement values on the mirrored CS.
            HoleToSupportingColumn.SetRectangularArrangerInfo(0, 60, 1, 2)
            m_ResultObjects.Add(HoleToSupportingColumn)

        End If
        'The second strut support ...similar to first but inverted relative to the yaxis

        If Not (New Axis((m_SystemCS.ZAxis), secondCutPoint)).IntersectWithBeam(m_SupportingColumn, hitPoint, eBodyContext.eNormal, True, False) Then _
        Throw New CancelRuleException
        ' The second cleat repeats the first cleat's construction from secondCutPoint, with the
        ' 120 run flipped to -Y.
        rpPoint.setFrom(hitPoint)

        'object located 2mm in the X direction from the column
        dummyvec.setFrom(m_SystemCS.XAxis)
        dummyvec.Normalize()
        If VRatColumnChangeHanding Then
            dummyvec.Multiply(2)
        Else
            dummyvec.Multiply(-2)
        End If


        rpPoint.Add(dummyvec)
        rpo.setFrom(rpPoint)

        dummyvec.setFrom(m_SystemCS.YAxis)
        dummyvec.Normalize()
        dummyvec.Multiply(-120)
        rpo.Add(dummyvec)


        insdata.setFrom(rp)

        insdata.RotateCSAroundZ(Math.PI / 2)

        ' Repeating m_RailCount in the name, for example "#633" instead of "#63" for rail 3, keeps
        ' these role names apart from the first cleat's.
        Me.m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#6" & m_RailCount & m_RailCount, eClassType.eIStraightBeam, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(Me.m_LeftStrutEndCleatRole)
        Me.m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(StrutEndCleatRoleName & "#7" & m_RailCount & m_RailCount, eClassType.eIStraightBeam, False)
        ASBaseLibrary.RoofAntiSagBase1.EnableBeamAttributes(Me.m_RightStrutEndCleatRole)

        Dim secondChanForCleat As AstSTEELAUTOMATIONLib.StraightBeam
        If VRatColumnChangeHanding Then
            ' Start and end are the reverse of the first cleat's order for the same handing, which
            ' follows the inverted Y run.
            secondChanForCleat = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, Me.m_RightStrutEndCleatRole, rpPoint, rpo, insdata)
        Else
            secondChanForCleat = (ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, Me.m_LeftStrutEndCleatRole, rpo, rpPoint, insdata))
        End If
        secondChanForCleat.refAxis = eProfRefAxis.eProfRightTop
        secondChanForCleat.Material = StrutEndCleatMaterial
        secondChanForCleat.Coating = StrutEndCleatCoating
        secondChanForCleat.Denotation = StrutEndCleatName
        secondChanForCleat.Note = StrutEndCleatOthers
        If Not StrutEndCleatCommodity = "" Then
            secondChanForCleat.ItemNumber = StrutEndCleatCommodity
        End If
        m_ResultObjects.Add(secondChanForCleat)

        'create another refence point
        insdata.setFrom(rp)

        'midpoint
        dummypoint = GeometryHelpers.RelativePoint(rpPoint, rpo, 0.5)
        dummyvec.setFrom(m_SystemCS.XAxis)
        dummyvec.Normalize()
        If VRatColumnChangeHanding Then
            dummyvec.Multiply(-38)
        Else
            dummyvec.Multiply(38)
        End If
        dummypoint.Add(dummyvec)

        insdata.Origin = dummypoint

        'the bolt leaving
        BoltToConnect = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType,
                                             0, 60, 1, 2,
                                             strutData.BoltDiameter, insdata)
        BoltToConnect.AssemblyLocation = eAssembleLocation.eAssL_Sequence0
        BoltToConnect.BoltSet = BoltsAssembly
        BoltToConnect.SetHoleTolerance(2.0, True)

        ' A fresh array is used so the second bolt joins only the column and the second cleat.
        ObjectforCleats = ThisJoint.CreateObjectsArray()
        ObjectforCleats.Add(m_SupportingColumn)
        ObjectforCleats.Add(secondChanForCleat)
        BoltToConnect.Connect(ObjectforCleats, eAssembleLocation.eAssL_Sequence0)
        m_ResultObjects.Add(BoltToConnect)

        'holes in column
        If VRCCreateOppositeHolesOnColumn Then
            'offset the cs to drill through the column
            dummypoint.setFrom(insdata.Origin)
            ' This is the same mirroring across the system YZ plane as for the first cleat's
            ' holes.
            dummypoint.TransformBy(m_SystemCS.Matrix3d.Inverse)
            dummyvec.Create(dummypoint.x, 0, 0)
            dummyvec.Multiply(-2)
            insdata.TranslateCS(dummyvec)


            'the normal hole
            Dim HoleToSupportingColumn = Me.m_SupportingColumn.CreateHolePattern(holeRole, eHoleType.eBHole, ePatternArranger.eRectangular, strutData.BoltDiameter + 2, 0, insdata)
            HoleToSupportingColumn.SetRectangularArrangerInfo(0, 60, 1, 2)
            m_ResultObjects.Add(HoleToSupportingColumn)

        End If

        'the welds on the new cleats

        dummypoint = ASBaseLibrary.GeometryHelpers.RelativePoint(chanForCleat.StartPoint, chanForCleat.EndPoint, 0.5)
        dummyvec.setFrom(m_SystemCS.Zaxis)
        dummyvec.Normalize()
        dummyvec.Multiply(chanForCleat.getProfType.getGeometricalData(1))
        dummypoint.Add(dummyvec)

        Dim weldPoint As Point3d
        weldPoint = New Point3d
        weldPoint.setFrom(dummypoint)

        Dim ofweld As AstSTEELAUTOMATIONLib.AstObjectsArr
        Dim strutWeld As AstSTEELAUTOMATIONLib.Weld

        ' One weld joins all three parts: the first cleat, the strut and the second cleat.
        ofweld = ThisJoint.CreateObjectsArray()
        ofweld.Add(chanForCleat)
        ofweld.Add(strutBeam)
        ofweld.Add(secondChanForCleat)

        ' The weld CS keeps rp's axes, with its origin moved to the weld point.
        insdata.setFrom(rp)
        insdata.Origin = weldPoint


        strutWeld = ThisJoint.CreateWeld(m_WeldsRole, Me.UpperWeldType, Me.UpperWeldSize, weldPoint, insdata)

        strutWeld.AssemblyLocation = eAssembleLocation.eAssL_Sequence1
        ' The first main seam takes the upper weld settings and the second takes the lower ones;
        ' both pass LowerWeldDistanceFromUpper.
        strutWeld.ChangeSeamType(eWeldSeam.eWeldSeamMainFirst, Me.UpperWeldType, Me.UpperWeldSurfaceShape, Me.UpperWeldPreparation, Me.UpperWeldSize, Me.LowerWeldDistanceFromUpper)
        strutWeld.ChangeSeamType(eWeldSeam.eWeldSeamMainSecond, Me.LowerWeldType, Me.LowerWeldSurfaceShape, Me.LowerWeldPreparation, Me.LowerWeldSize, Me.LowerWeldDistanceFromUpper)
        strutWeld.ChangeWeldInfos(Me.WeldSingleLength, Me.WeldContinuous, Me.WeldText)

        ' The weld is connected in assembly sequence 1, while the bolts above use sequence 0.
        strutWeld.Connect(ofweld, eAssembleLocation.eAssL_Sequence1)

        m_ResultObjects.Add(strutWeld)


    End Sub
End Class
