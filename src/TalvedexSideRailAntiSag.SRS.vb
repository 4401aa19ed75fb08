' Builds one Talvedex side-rail anti-sag strut, with its cleats, optional packing plates, bolts
' and weld, between a pair of members: two adjacent side rails, or the last rail and the eaves
' beam when IsEavesHanger is set. The method shifts a copy of the system CS along X by the
' setting-out distance. It then intersects a Y-direction axis first with the lower member and then
' with the upper one, which gives the two anchor points that every later part is measured from.
' Packing-plate flags are set first because they decide the bolt kind, the bolt connections, the
' strut line and the end shortenings. The fields m_RailCount and m_RowCount index both SideRails
' and m_StrutFixingBolts, and the upper bolt is stored at m_RailCount + 1 so the call for the next
' rail pair reuses it instead of making a duplicate. SideRailFlushWeb is rewritten in place, so
' its new value carries into the checks that follow.
Imports Microsoft.VisualBasic.CompilerServices
Imports DSCODBCCOMLib
Imports DSCGEOMCOMLib
Imports DSCPROFILESACCESSCOMLib
Imports AstSTEELAUTOMATIONLib
Imports ASBaseLibrary
Imports ASBaseLibrary.RoofAntiSagBase1
Imports ASBaseLibrary.SideAntiSag1
Imports ASTCONTROLSLib
Imports System.Configuration
Imports System.Runtime.InteropServices
Imports Point3d = DSCGEOMCOMLib.Point3d
Imports Vector3d = DSCGEOMCOMLib.Vector3d

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

    '''<summary> 
    ''' Create Talvedex SRS.
    ''' </summary>  
    ''' <param name="settingOut">The setting out distance of the SRS(mm).</param>
    ''' <param name="strutData">The strut data.</param> 

    Private Sub CreateTalvedexSRS(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsEavesHanger As Boolean = False, Optional ByVal IsRCR As Boolean = False)

        ' A separate CS3d initialised from the base system CS, so moving its origin leaves
        ' MyBase.SystemCS unchanged; later steps still read Z and X from MyBase.SystemCS.
        Dim SystemCS As New CS3d
        SystemCS.setFrom(MyBase.SystemCS)

        ' Y-direction width, in mm, that a packing plate adds on a rail flange; it places the
        ' plates and lengthens the strut line and its shortenings whenever a plate exists.
        Dim FlangeLengthOnRail As Double = 6.0R
        Dim vect As New Vector3d
        Dim SRSStart As New Point3d

        ' Moves the local origin along X by settingOut, so a setting-out of 1500 puts this strut
        ' 1500 mm along X from the base origin.
        vect.setFrom(SystemCS.XAxis)
        vect.Normalize()
        vect.Multiply(settingOut)
        SRSStart.setFrom(SystemCS.Origin)
        SRSStart.Add(vect)
        SystemCS.Origin = SRSStart

        ' The reference point is given in local coordinates as (0, y, z), and only its X and Z
        ' matter because the axis built through it runs along Y; Z picks the bolt height: standard
        ' struts use GaugeLine1 + GaugeLine2 / 2 (40 + 60 / 2 = 70), non-RCR eaves use GaugeLine1
        ' + GaugeLine2, and RCR eaves use Height - CSRotation.
        Dim theRefPoint As New Point3d
        Dim theProjectedPoint As New Point3d
        If IsEavesHanger Then
            If (IsRCR) Then
                theRefPoint.Create(0, 999999, RailData.Height - strutData.CSRotation)
            Else
                theRefPoint.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2)
            End If
        Else
            theRefPoint.Create(0, 999999, RailData.GaugeLine1 + RailData.GaugeLine2 / 2)
        End If

        ' Converts the local point into model coordinates so the axis can be intersected with real
        ' beams.
        theRefPoint.TransformBy(SystemCS.Matrix3d)
        Dim theRefAxis As New Axis(SystemCS.YAxis, theRefPoint)

        ' Standard struts span SideRails(m_RailCount) to SideRails(m_RailCount + 1), so
        ' m_RailCount must be at most SideRails.Count - 2; eaves hangers span the last rail to
        ' EavesBeam.
        Dim LowerSideRail As StraightBeam
        Dim UpperSideRail As StraightBeam
        If IsEavesHanger Then
            LowerSideRail = SideRails(SideRails.Count - 1)
            UpperSideRail = EavesBeam
        Else
            LowerSideRail = SideRails(m_RailCount)
            UpperSideRail = SideRails(m_RailCount + 1)
        End If

        ' Rail thicknesses are used later to offset the strut start and its start shortening away
        ' from the lower rail.
        Dim LowerSideRailThickness As Double = SideAntiSagBase2.GetRailThickness(LowerSideRail, ManufacturerName)
        Dim UpperSideRailThickness As Double = SideAntiSagBase2.GetRailThickness(UpperSideRail, ManufacturerName)

        Dim theIntersectionPoint As New Point3d
        Dim theIntersectionAxis As Axis
        ' If the axis misses either member, CancelRuleException aborts the rule before any part
        ' has been added to ResultObjects.
        If Not theRefAxis.IntersectWithBeam(LowerSideRail, theIntersectionPoint) Then Throw New CancelRuleException
        ' theRefPoint now lies on the lower rail, and a second Y axis through it finds the
        ' matching point on the upper member (theProjectedPoint).
        theRefPoint.setFrom(theIntersectionPoint)

        theIntersectionAxis = New Axis(SystemCS.YAxis, theRefPoint)
        If Not theIntersectionAxis.IntersectWithBeam(UpperSideRail, theIntersectionPoint) Then Throw New CancelRuleException
        theProjectedPoint.setFrom(theIntersectionPoint)

        ' For eaves hangers both points drop GaugeLine2 / 2 along Z; in the non-RCR case
        ' GaugeLine1 + GaugeLine2 - GaugeLine2 / 2 lands on the same mid-hole height as a standard
        ' strut.
        If IsEavesHanger Then
            vect.setFrom(SystemCS.ZAxis)
            vect.Normalize()
            vect.Multiply(RailData.GaugeLine2 / -2)
            theRefPoint.Add(vect)
            theProjectedPoint.Add(vect)
        End If

        Dim Line1Pt1 As New Point3d
        Dim Line1Pt2 As New Point3d
        Dim LineCS As New CS3d

        ' These flags select countersunk bolts, add the plates to bolt connections and add
        ' FlangeLengthOnRail to the strut line and shortenings.
        Dim CreatedPackingPlate1 As Boolean = False
        Dim CreatedPackingPlate2 As Boolean = False

        ' The countersunk bolt role is built in advance but only used when a packing plate is
        ' created.
        Dim CSKBoltsRole As Role = ConstructRole("Bolt#99", CType(406, eClassType))
        EnableBoltAttributes(CSKBoltsRole)
        Dim PackingPlate As StraightBeam

        ' A bottom packing plate is considered only for the first rail pair of a C-section run
        ' whose flush-web setting includes the bottom. When CheckRailFlange returns True, no plate
        ' is made and the bottom is dropped from SideRailFlushWeb (Both becomes Top, Bottom
        ' becomes None). That rewritten value is what the top-rail check below reads.
        If m_RailCount = 0 AndAlso Me.IsCSection = True Then
            If Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Bottom" Then
                If CheckRailFlange(SystemCS, LowerSideRail, theProjectedPoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                    If Me.SideRailFlushWeb = "Both" Then
                        Me.SideRailFlushWeb = "Top"

                    ElseIf Me.SideRailFlushWeb = "Bottom" Then
                        Me.SideRailFlushWeb = "None"

                    End If
                Else
                    ' theRefPoint itself is moved 6 mm along Y, so the lower cleat, its bolt and
                    ' the strut start all follow the plate.
                    vect.setFrom(SystemCS.YAxis)
                    vect.Normalize()
                    vect.Multiply(FlangeLengthOnRail)
                    theRefPoint.Add(vect)
                    Line1Pt1.setFrom(theRefPoint)
                    Line1Pt2.setFrom(theRefPoint)

                    ' The plate runs along base Z for (GaugeLine2 + 60) / 2 each side of the
                    ' point, so GaugeLine2 = 60 gives a plate 120 mm long.
                    vect.setFrom(MyBase.SystemCS.ZAxis)
                    vect.Normalize()
                    vect.Multiply((RailData.GaugeLine2 + 60) / 2)
                    Line1Pt1.Add(vect)
                    vect.Multiply(-1)
                    Line1Pt2.Add(vect)

                    ' Stepping back FlangeLengthOnRail / 2 centres the plate on the 6 mm band
                    ' between the rail face and the moved reference point.
                    vect.setFrom(SystemCS.YAxis)
                    vect.Normalize()
                    vect.Multiply(-FlangeLengthOnRail / 2)
                    Line1Pt1.Add(vect)
                    Line1Pt2.Add(vect)

                    ' Turns the CS a quarter turn about Y and then X to orient the plate section
                    ' on the rail.
                    LineCS.setFrom(SystemCS)
                    LineCS.RotateCSAroundY(Math.PI / 2)
                    LineCS.RotateCSAroundX(Math.PI / 2)

                    ' The role name embeds rail and row counts so each plate gets its own role;
                    ' the top plate below appends m_RowCount again to keep its name distinct from
                    ' this one.
                    m_PackingPlateRole = ConstructRole(PackingPlateRoleName & "#" & 10 & m_RailCount & m_RowCount, eClassType.StraightBeam)
                    EnableBeamAttributes(m_PackingPlateRole)

                    PackingPlate = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_PackingPlateRole, Line1Pt1, Line1Pt2, LineCS)
                    PackingPlate.Material = PackingPlateMaterial
                    PackingPlate.Coating = PackingPlateCoating
                    PackingPlate.Denotation = PackingPlateName
                    PackingPlate.Note = PackingPlateOthers

                    If PackingPlateCommodity <> "" Then PackingPlate.ItemNumber = PackingPlateCommodity
                    ResultObjects.Add(PackingPlate)
                    CreatedPackingPlate1 = True
                End If


            End If
        End If


        Dim PackingPlate2 As StraightBeam

        ' The top packing plate is considered only on the last rail pair (NumberOfRails - 2). An
        ' eaves beam with EavesHangerStrut set skips it the same way a True CheckRailFlange result
        ' does, and Both becomes Bottom while Top becomes None.
        If m_RailCount = NumberOfRails - 2 AndAlso Me.IsCSection = True Then
            If Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Top" Then
                If (Me.IsEavesBeam AndAlso EavesHangerStrut) OrElse CheckRailFlange(SystemCS, UpperSideRail, theRefPoint, RailData.Height - (RailData.GaugeLine1 + RailData.GaugeLine2 / 2), 3) Then
                    If Me.SideRailFlushWeb = "Both" Then
                        Me.SideRailFlushWeb = "Bottom"

                    ElseIf Me.SideRailFlushWeb = "Top" Then
                        Me.SideRailFlushWeb = "None"

                    End If
                Else

                    vect.setFrom(SystemCS.YAxis) 'We never "Top" or "both" In eaves we use eaves beam so need to change offset for web top.
                    vect.Normalize()
                    vect.Multiply(-FlangeLengthOnRail)
                    ' Mirrors the bottom-plate logic: theProjectedPoint moves 6 mm back toward the
                    ' lower rail, and the plate is then centred +3 mm from it.
                    theProjectedPoint.Add(vect)
                    Line1Pt1.setFrom(theProjectedPoint)
                    Line1Pt2.setFrom(theProjectedPoint)

                    vect.setFrom(MyBase.SystemCS.ZAxis)
                    vect.Normalize()
                    vect.Multiply((RailData.GaugeLine2 + 60) / 2)
                    Line1Pt1.Add(vect)
                    vect.Multiply(-1)
                    Line1Pt2.Add(vect)

                    vect.setFrom(SystemCS.YAxis)
                    vect.Normalize()
                    vect.Multiply(FlangeLengthOnRail / 2)
                    Line1Pt1.Add(vect)
                    Line1Pt2.Add(vect)

                    LineCS.setFrom(SystemCS)
                    LineCS.RotateCSAroundY(Math.PI / 2)
                    LineCS.RotateCSAroundX(Math.PI / 2)

                    m_PackingPlateRole = ConstructRole(PackingPlateRoleName & "#" & 10 & m_RailCount & m_RowCount & m_RowCount, eClassType.StraightBeam)
                    EnableBeamAttributes(m_PackingPlateRole)
                    PackingPlate2 = ThisJoint.CreateStraightBeam(strutData.RidgeCleatClassName, strutData.RidgeCleatSectionName, m_PackingPlateRole, Line1Pt1, Line1Pt2, LineCS)
                    PackingPlate2.Material = PackingPlateMaterial
                    PackingPlate2.Coating = PackingPlateCoating
                    PackingPlate2.Denotation = PackingPlateName
                    PackingPlate2.Note = PackingPlateOthers

                    If PackingPlateCommodity <> "" Then PackingPlate2.ItemNumber = PackingPlateCommodity
                    ResultObjects.Add(PackingPlate2)
                    CreatedPackingPlate2 = True
                End If


            End If
        End If


        '/////////////////////Create Strut End Cleat . Construct Role
        Line1Pt1.setFrom(theRefPoint)

        ' Lower cleat: it starts at the reference point offset by Cleat.Offset along X and is
        ' centred on it along Z; with Lenght = 100, Pt1 sits at -50 and Pt2 at Pt1 + 100 (the -50
        ' vector times -2).
        vect.setFrom(MyBase.SystemCS.XAxis)
        vect.Normalize()
        vect.Multiply(strutData.Cleat.Offset)
        Line1Pt1.Add(vect)

        vect.setFrom(MyBase.SystemCS.ZAxis)
        vect.Normalize()
        vect.Multiply(strutData.Cleat.Lenght / -2)
        Line1Pt1.Add(vect)

        Line1Pt2.setFrom(Line1Pt1)

        vect.Multiply(-2)
        Line1Pt2.Add(vect)

        LineCS.setFrom(SystemCS)
        ' A quarter turn about Z orients the cleat outstand.
        LineCS.RotateCSAroundZ(Math.PI / 2)

        m_StrutEndCleatRole = ConstructRole(StrutEndCleatRoleName & "#" & 5 & m_RailCount & m_RowCount, eClassType.StraightBeam)
        EnableBeamAttributes(m_StrutEndCleatRole)

        Dim StrutEndCleat As StraightBeam = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName,
            m_StrutEndCleatRole, Line1Pt1, Line1Pt2, LineCS)
        ' Ref axis is fixed so the Cleat.Offset used above measures from a known profile edge.
        StrutEndCleat.refAxis = eProfRefAxis.WebMaxZTopFlangeMaxY

        StrutEndCleat.Material = StrutEndCleatMaterial

        StrutEndCleat.Coating = StrutEndCleatCoating
        StrutEndCleat.Denotation = StrutEndCleatName
        StrutEndCleat.Note = StrutEndCleatOthers

        If StrutEndCleatCommodity <> "" Then StrutEndCleat.ItemNumber = StrutEndCleatCommodity
        ResultObjects.Add(StrutEndCleat)

        '/// Create Strut End Bolt and Add Stiffener.
        Dim StrutEndBolt As Bolt
        ' Creates the lower bolt only if none is stored for [m_RowCount, m_RailCount]. Its origin
        ' is the cleat midpoint moved back by Cleat.Offset along X, which puts it on the rail
        ' line. When a bolt already exists, the code only connects this cleat to it.
        Dim BoltConnectedObjects As AstObjectsArr = ThisJoint.CreateObjectsArray
        If m_StrutFixingBolts(m_RowCount, m_RailCount) Is Nothing Then
            LineCS.setFrom(SystemCS)
            LineCS.RotateCSAroundX(Math.PI / 2)
            SRSStart = RelativePoint(Line1Pt1, Line1Pt2, 0.5) 'Bolt hole will be exactly on centre of outstand.
            vect.setFrom(MyBase.SystemCS.XAxis)
            vect.Normalize()
            vect.Multiply(strutData.Cleat.Offset * -1)
            SRSStart.Add(vect)
            LineCS.Origin = SRSStart

            ' With a bottom plate, countersunk bolts join plate, rail and cleat. The rail hole
            ' becomes slotted with head diameter 2d and sunk depth (2d - d - 2) / 2, so d = 12
            ' gives a head of 24 and a depth of 5. The plate hole tolerance becomes 36 - d, which
            ' is 24 for d = 12.
            If CreatedPackingPlate1 = True Then
                StrutEndBolt = ThisJoint.CreateBoltInfinitMid(CSKBoltsRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, LineCS)

                StrutEndBolt.AssemblyLocation = eAssembleLocation.FromHigher
                StrutEndBolt.BoltSet = BoltsAssembly
                StrutEndBolt.SetHoleTolerance(2, True)

                BoltConnectedObjects.Add(PackingPlate)
                BoltConnectedObjects.Add(LowerSideRail)
                BoltConnectedObjects.Add(StrutEndCleat)
                StrutEndBolt.Connect(BoltConnectedObjects, eAssembleLocation.FromHigher)

                Dim boleHoleDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()

                boleHoleDef.HoleType = eHoleType.SlottedWithCircularEndFull
                boleHoleDef.HoleTolerance = 2
                boleHoleDef.HoleHeadDiameter = strutData.BoltDiameter * 2
                boleHoleDef.HoleSunkDepth = ((strutData.BoltDiameter * 2) - strutData.BoltDiameter - 2) / 2
                boleHoleDef.HoleAlpha_e = 90
                StrutEndBolt.ChangeHole(LowerSideRail, boleHoleDef)

                boleHoleDef.HoleType = eHoleType.Normal
                boleHoleDef.HoleTolerance = 36 - strutData.BoltDiameter
                StrutEndBolt.ChangeHole(PackingPlate, boleHoleDef)

            Else

                ' Without a plate, the normal bolt type and role join just the rail and the cleat.
                StrutEndBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, LineCS)
                StrutEndBolt.AssemblyLocation = eAssembleLocation.FromHigher
                StrutEndBolt.BoltSet = BoltsAssembly
                StrutEndBolt.SetHoleTolerance(2, True)

                BoltConnectedObjects.Add(LowerSideRail)
                BoltConnectedObjects.Add(StrutEndCleat)
                StrutEndBolt.Connect(BoltConnectedObjects, eAssembleLocation.FromHigher)
            End If

            ResultObjects.Add(StrutEndBolt)
            ' Stored so that any later call with the same row and rail indices reuses this bolt
            ' rather than creating another.
            m_StrutFixingBolts(m_RowCount, m_RailCount) = StrutEndBolt
        Else
            ' Reached when the previous rail pair's call stored its upper bolt here; only this new
            ' cleat is added to that bolt's connection.
            StrutEndBolt = m_StrutFixingBolts(m_RowCount, m_RailCount)
            BoltConnectedObjects.Add(StrutEndCleat)
            StrutEndBolt.Connect(BoltConnectedObjects, eAssembleLocation.FromHigher)
        End If

        ' Rebuilt with an extra m_RowCount so the upper or eaves cleat created below has a
        ' different role name from the lower cleat.
        m_StrutEndCleatRole = ConstructRole(StrutEndCleatRoleName & "#" & 5 & m_RailCount & m_RowCount & m_RowCount, eClassType.StraightBeam)
        EnableBeamAttributes(m_StrutEndCleatRole)
        '///////////////////////////////////////////////////////Create the eaves strut clip.

        Dim tempPlane As New plane
        Dim SRSEndCleat As StraightBeam
        Dim SRSEndCleatSectionName As String = strutData.DroppedCleatSectionName
        Dim isMirrored As Boolean = False


        ' CSRotation below 90 marks a mirrored strut, which changes the eaves cleat placement, the
        ' strut roll and the eaves end gap.
        If strutData.CSRotation < 90 Then isMirrored = True

        'eaves eaves beam does not transmit moments.            
        If IsEavesHanger Then
            ' Turned eaves cleat: starts at the projected point, rises along Z by CSRotation +
            ' GaugeLine2 / 2 (RCR) or Height - GaugeLine1 - GaugeLine2 / 2, so 200 - 40 - 30 =
            ' 130. It then drops by EavesBeamGaugeLine3 + Cleat.Offset.
            If UseTurnedSRS Then
                SRSStart.setFrom(theProjectedPoint)

                vect.setFrom(SystemCS.ZAxis)
                vect.Normalize()

                If IsRCR Then
                    vect.Multiply(strutData.CSRotation + RailData.GaugeLine2 / 2)
                Else
                    vect.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
                End If
                SRSStart.Add(vect)

                ' vect still points along Z, so normalizing and using a negative length moves the
                ' start back down.
                vect.Normalize()
                vect.Multiply(-EavesBraceData.EavesBeamGaugeLine3 - strutData.Cleat.Offset)
                SRSStart.Add(vect)


                Line1Pt1.setFrom(SRSStart)
                Line1Pt2.setFrom(SRSStart)

                ' The cleat spans 43 + Cleat.Offset either side of the start along X.
                vect.setFrom(SystemCS.XAxis)
                vect.Normalize()
                vect.Multiply(-43 - strutData.Cleat.Offset)
                Line1Pt1.Add(vect)

                vect.Multiply(-1)
                Line1Pt2.Add(vect)

                LineCS.setFrom(SystemCS)
                LineCS.RotateCSAroundZ(Math.PI)
                LineCS.RotateCSAroundX(-Math.PI / 2)


                ' Mirrored struts swap the cleat's ends, which reverses its direction, and lift
                ' both ends by 2 * Cleat.Offset along Z.
                If isMirrored Then
                    SRSStart.setFrom(Line1Pt1)
                    Line1Pt1.setFrom(Line1Pt2)
                    Line1Pt2.setFrom(SRSStart)

                    vect.setFrom(SystemCS.ZAxis)
                    vect.Normalize()
                    vect.Multiply(strutData.Cleat.Offset * 2)
                    Line1Pt1.Add(vect)
                    Line1Pt2.Add(vect)
                End If
            Else
                ' Straight eaves cleat: same rise as the turned case, then 13 mm down and
                ' Cleat.Offset along X, with the cleat hanging 84 mm below that point.
                SRSStart.setFrom(theProjectedPoint)
                vect.setFrom(SystemCS.ZAxis)

                vect.Normalize()

                If IsRCR Then
                    vect.Multiply(strutData.CSRotation + RailData.GaugeLine2 / 2)
                Else
                    vect.Multiply(RailData.Height - RailData.GaugeLine1 - RailData.GaugeLine2 / 2)
                End If

                SRSStart.Add(vect)

                vect.setFrom(SystemCS.ZAxis)

                vect.Normalize()

                vect.Multiply(-13)

                SRSStart.Add(vect)

                vect.setFrom(SystemCS.XAxis)

                vect.Normalize()

                vect.Multiply(strutData.Cleat.Offset)

                SRSStart.Add(vect)

                Line1Pt2.setFrom(SRSStart)

                Line1Pt1.setFrom(Line1Pt2)

                vect.setFrom(SystemCS.ZAxis)

                vect.Normalize()

                vect.Multiply(-84)

                Line1Pt1.Add(vect)

                LineCS.setFrom(SystemCS)
                LineCS.RotateCSAroundY(-Math.PI / 2)
                LineCS.RotateCSAroundX(Math.PI / 2)
                ' This branch takes its section name from strutData.HoleType instead of
                ' DroppedCleatSectionName.
                SRSEndCleatSectionName = strutData.HoleType
            End If

            ' Built from Line1Pt2 to Line1Pt1, so the swap in the mirrored case flips the cleat.
            SRSEndCleat = ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName, SRSEndCleatSectionName, m_StrutEndCleatRole,
                                                    Line1Pt2, Line1Pt1, LineCS)
            SRSEndCleat.refAxis = eProfRefAxis.WebMaxZTopFlangeMaxY
            SRSEndCleat.Material = StrutEndCleatMaterial
            SRSEndCleat.Coating = StrutEndCleatCoating
            SRSEndCleat.Denotation = StrutEndCleatName
            SRSEndCleat.Note = StrutEndCleatOthers

            If StrutEndCleatCommodity <> "" Then SRSEndCleat.ItemNumber = StrutEndCleatCommodity

            ResultObjects.Add(SRSEndCleat)
            ' Eaves stiffeners are placed from the projected point on the eaves member and this
            ' cleat.
            CreateTalvedexEavesStiffeners(SystemCS, theProjectedPoint, SRSEndCleat, True)

        Else 'standard strut
            ' The standard upper cleat copies the lower cleat's line, projected onto the plane
            ' through theProjectedPoint normal to Y, and runs reversed with the CS turned 180
            ' degrees about Z.
            tempPlane.CreateFromPointAndNormal(theProjectedPoint, SystemCS.YAxis)
            Line1Pt1.orthoProject(tempPlane)
            Line1Pt2.orthoProject(tempPlane)

            LineCS.setFrom(SystemCS)
            LineCS.RotateCSAroundZ(Math.PI)
            LineCS.RotateCSAroundX(-Math.PI / 2)

            SRSEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, m_StrutEndCleatRole,
                                                    Line1Pt2, Line1Pt1, LineCS)
            SRSEndCleat.refAxis = eProfRefAxis.WebMaxZTopFlangeMaxY
            SRSEndCleat.Material = StrutEndCleatMaterial
            SRSEndCleat.Coating = StrutEndCleatCoating
            SRSEndCleat.Denotation = StrutEndCleatName
            SRSEndCleat.Note = StrutEndCleatOthers

            If StrutEndCleatCommodity <> "" Then SRSEndCleat.ItemNumber = StrutEndCleatCommodity

            ResultObjects.Add(SRSEndCleat)

            ' The upper bolt uses the same centring as the lower one: the cleat midpoint moved
            ' back by Cleat.Offset along X.
            LineCS.setFrom(SystemCS)
            LineCS.RotateCSAroundX(Math.PI / 2)
            SRSStart = RelativePoint(Line1Pt1, Line1Pt2, 0.5) 'Bolt hole will be exactly on centre of outstand.
            vect.setFrom(MyBase.SystemCS.XAxis)
            vect.Normalize()
            vect.Multiply(strutData.Cleat.Offset * -1)
            SRSStart.Add(vect)
            LineCS.Origin = SRSStart

            Dim UpperEndBolt As Bolt
            If CreatedPackingPlate2 Then

                ' With a top plate the bolt CS is turned half a turn about X, so the countersunk
                ' bolt is inserted from the opposite side to the lower one.
                LineCS.RotateCSAroundX(Math.PI)

                UpperEndBolt = ThisJoint.CreateBoltInfinitMid(CSKBoltsRole, BoltsGrade, "CSK", 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, LineCS)
                UpperEndBolt.AssemblyLocation = eAssembleLocation.FromHigher
                UpperEndBolt.BoltSet = BoltsAssembly
                UpperEndBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(UpperEndBolt)

                ' Stored one rail up so the next rail pair's call finds it and connects its lower
                ' cleat to this bolt.
                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = UpperEndBolt

                BoltConnectedObjects = ThisJoint.CreateObjectsArray()
                BoltConnectedObjects.Add(SRSEndCleat)
                BoltConnectedObjects.Add(UpperSideRail)
                ' The upper plate is connected only when CreatedPackingPlate2 is set, the only
                ' case where PackingPlate2 was assigned.
                BoltConnectedObjects.Add(PackingPlate2)
                UpperEndBolt.Connect(BoltConnectedObjects, eAssembleLocation.FromHigher)

                Dim boleHoleDef As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter()

                ' Same hole changes as the lower plated bolt: slotted hole in the rail, normal
                ' hole with tolerance 36 - d in the plate.
                boleHoleDef.HoleType = eHoleType.SlottedWithCircularEndFull
                boleHoleDef.HoleTolerance = 2
                boleHoleDef.HoleHeadDiameter = strutData.BoltDiameter * 2
                boleHoleDef.HoleSunkDepth = ((strutData.BoltDiameter * 2) - strutData.BoltDiameter - 2) / 2
                boleHoleDef.HoleAlpha_e = 90
                UpperEndBolt.ChangeHole(UpperSideRail, boleHoleDef)

                boleHoleDef.HoleType = eHoleType.Normal
                boleHoleDef.HoleTolerance = 36 - strutData.BoltDiameter
                UpperEndBolt.ChangeHole(PackingPlate2, boleHoleDef)


            Else
                ' Without a top plate, the normal bolt joins the upper cleat to the upper rail and
                ' is stored for the next rail pair in the same way.
                UpperEndBolt = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, RailData.GaugeLine2, 1, 2, strutData.BoltDiameter, LineCS)
                UpperEndBolt.AssemblyLocation = eAssembleLocation.FromHigher
                UpperEndBolt.BoltSet = BoltsAssembly
                UpperEndBolt.SetHoleTolerance(2, True)
                ResultObjects.Add(UpperEndBolt)

                m_StrutFixingBolts(m_RowCount, m_RailCount + 1) = UpperEndBolt

                BoltConnectedObjects = ThisJoint.CreateObjectsArray()
                BoltConnectedObjects.Add(SRSEndCleat)
                BoltConnectedObjects.Add(UpperSideRail)
                UpperEndBolt.Connect(BoltConnectedObjects, eAssembleLocation.FromHigher)

            End If
        End If

        '//////////////////////////////////////////////////////////////////////////////////////Strut Line 
        'We want to place strut line on centreline of strut using cleat offsets to determine the eccentricities 

        Dim cleatThickness As Double = StrutEndCleat.getProfType().getGeometricalData(eProfCommonData.t1)
        ' Strut start: reference point moved Offset - t1 along X, where t1 is the cleat thickness.
        ' Along Z it moves GaugeLine2 / -2 + strutData.Offset, so 60 and 10 give -20. RCR adds
        ' CSRotation - (Height - GaugeLine1) to GaugeLine2 / 2 before the Offset.
        Line1Pt1.setFrom(theRefPoint)

        vect.setFrom(SystemCS.XAxis)
        vect.Normalize()

        vect.Multiply(strutData.Cleat.Offset - cleatThickness)
        Line1Pt1.Add(vect)

        vect.setFrom(SystemCS.ZAxis)
        vect.Normalize()

        If IsRCR Then
            vect.Multiply(RailData.GaugeLine2 / 2 + strutData.CSRotation - (RailData.Height - RailData.GaugeLine1) + strutData.Offset)
        Else
            vect.Multiply(RailData.GaugeLine2 / -2 + strutData.Offset)
        End If

        Line1Pt1.Add(vect)

        If IsEavesHanger AndAlso UseTurnedSRS Then 'Apply cleat end gap at beam end to clear cleat.

            ' Turned eaves struts rise by Height - GaugeLine1 - Offset less EavesBeamGaugeLine3 +
            ' Cleat.Offset - t1, plus 2 mm more when mirrored.
            Dim heightCSO As Double = RailData.Height - RailData.GaugeLine1 - strutData.Offset

            heightCSO -= EavesBraceData.EavesBeamGaugeLine3 + strutData.Cleat.Offset - cleatThickness

            vect.setFrom(SystemCS.ZAxis)
            vect.Normalize()
            If isMirrored Then
                vect.Multiply(heightCSO + 2)
            Else
                vect.Multiply(heightCSO)
            End If
            Line1Pt1.Add(vect)

        ElseIf IsEavesHanger AndAlso Not UseTurnedSRS Then

            ' After the sign flip this is GaugeLine2 / 2 - Offset, and the next line subtracts
            ' Cleat.Rotation and adds Height / 2. With 60, 10, 5 and 200: 30 - 10 = 20, then 20 -
            ' 5 + 100 = 115 along Z.
            Dim heightCSO As Double = RailData.GaugeLine2 / -2 + strutData.Offset
            heightCSO *= -1 'correct sign
            ' It does not matter what is 'entered as eaves strut gauge line 3 , we assume its intended to be the same height up.

            heightCSO = heightCSO - strutData.Cleat.Rotation + (RailData.Height) / 2
            vect.setFrom(SystemCS.ZAxis)
            vect.Normalize()
            vect.Multiply(heightCSO)
            Line1Pt1.Add(vect)
        End If


        ' The start moves back along Y by the lower rail thickness, plus 6 mm when the bottom
        ' plate exists, so thickness 2 with a plate gives -8.
        vect.setFrom(SystemCS.YAxis)
        vect.Normalize()
        If CreatedPackingPlate1 Then
            vect.Multiply(-LowerSideRailThickness - FlangeLengthOnRail)
        Else
            vect.Multiply(-LowerSideRailThickness)
        End If

        Line1Pt1.Add(vect)



        ' The end point is the start projected onto the plane through the upper anchor normal to
        ' Y, so the strut runs purely along Y; the top plate adds 6 mm.
        tempPlane.CreateFromPointAndNormal(theProjectedPoint, SystemCS.YAxis)
        Line1Pt2.setFrom(Line1Pt1)
        Line1Pt2.orthoProject(tempPlane)


        If CreatedPackingPlate2 Then
            vect.setFrom(SystemCS.YAxis)
            vect.Normalize()
            vect.Multiply(FlangeLengthOnRail)
            Line1Pt2.Add(vect)
        End If

        ' The mirrored case adds a zero rotation, so only the unmirrored case rolls the strut by
        ' CSRotation degrees converted to radians (135 gives 0.75 pi).
        LineCS.setFrom(SystemCS)
        LineCS.RotateCSAroundZ(Math.PI / 2)
        LineCS.RotateCSAroundX(Math.PI)

        If isMirrored Then
            LineCS.RotateCSAroundX(0)
        Else
            LineCS.RotateCSAroundX(Math.PI * strutData.CSRotation / 180)
        End If

        m_SRSRole = ConstructRole(SRSRoleName & "#" & 6 & m_RailCount & m_RowCount, eClassType.StraightBeam)
        EnableBeamAttributes(m_SRSRole)

        Dim SRS As StraightBeam = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, m_SRSRole,
                                                      Line1Pt1, Line1Pt2, LineCS)
        ' The strut's reference axis comes from the cleat data, so the line computed above is
        ' interpreted against that profile edge.
        SRS.refAxis = strutData.Cleat.RefAxis

        SRS.Material = SRSMaterial
        SRS.Coating = SRSCoating
        SRS.Denotation = SRSName
        SRS.Note = SRSOthers

        If SRSCommodity <> "" Then SRS.ItemNumber = SRSCommodity
        SRS.Assembly = LotOrPhase

        ' The strut is the main part of its assembly, takes the SRS prefix and goes into
        ' LotOrPhase.
        SRS.IsMainPart = True
        SRS.MainPartPrefix = SRSPrefix

        ResultObjects.Add(SRS)

        Dim Cleat1BeamShortening As BeamShortening


        '///////////////////////////////////////////////////////////////////////////////////////Shortening on the Strut.
        'Create StrutBeam Shortening - At Strut End.
        SRSStart.setFrom(Line1Pt1)

        ' Start shortening gap is EndGap for standard struts, 30 for mirrored eaves struts and
        ' Cleat.CSRotation for other eaves struts. The plane sits gap + rail thickness (+6 with a
        ' plate) along Y from the start, so EndGap 10, thickness 2 and a plate give 18.
        vect.setFrom(SystemCS.YAxis)
        vect.Normalize()
        Dim strutEndGap As Double = strutData.EndGap
        If IsEavesHanger AndAlso isMirrored <> False Then
            strutEndGap = 30
        ElseIf IsEavesHanger Then
            strutEndGap = strutData.Cleat.CSRotation
        End If



        'All end gaps are same plus gauge line 2
        If CreatedPackingPlate1 Then
            vect.Multiply(strutEndGap + LowerSideRailThickness + FlangeLengthOnRail)
        Else
            vect.Multiply(strutEndGap + LowerSideRailThickness)
        End If
        SRSStart.Add(vect)

        tempPlane.CreateFromPointAndNormal(SRSStart, SystemCS.YAxis)
        Cleat1BeamShortening = SRS.addBeamShortening(eBeamEnd.ObjectStartOfAxis, tempPlane)
        ResultObjects.Add(Cleat1BeamShortening)

        ' The end gap is twice EndGap for eaves hangers, and the start gap is kept otherwise.
        If IsEavesHanger Then
            strutEndGap = strutData.EndGap * 2
        End If

        ' vect still points along Y; the end plane sits the gap (+6 with a top plate) back from
        ' Line1Pt2.
        SRSStart.setFrom(Line1Pt2)
        vect.Normalize()

        If CreatedPackingPlate2 Then
            vect.Multiply(-strutEndGap - FlangeLengthOnRail)
        Else
            vect.Multiply(-strutEndGap)
        End If
        SRSStart.Add(vect)

        tempPlane.CreateFromPointAndNormal(SRSStart, SystemCS.YAxis)
        Cleat1BeamShortening = SRS.addBeamShortening(eBeamEnd.ObjectEndOfAxis, tempPlane)
        ResultObjects.Add(Cleat1BeamShortening)

        ' The weld is placed at the strut's shortened end.
        Dim WeldRefPt As New Point3d
        WeldRefPt.setFrom(SRSStart)


        '/////////////////Connect Weld.

        Dim theConnectedObjects As AstObjectsArr = ThisJoint.CreateObjectsArray
        ' One weld joins the lower cleat, the strut and the upper or eaves cleat.
        theConnectedObjects.Add(StrutEndCleat)
        theConnectedObjects.Add(SRS)
        theConnectedObjects.Add(SRSEndCleat)
        LineCS.setFrom(SystemCS)
        LineCS.Origin = WeldRefPt
        Dim SRSWeld As Weld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, WeldRefPt, LineCS)

        SRSWeld.AssemblyLocation = eAssembleLocation.FromLower
        ' Both seams take their type, shape, preparation and size from the upper and lower weld
        ' settings, and each receives LowerWeldDistanceFromUpper.
        SRSWeld.ChangeSeamType(eWeldSeam.First, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        SRSWeld.ChangeSeamType(eWeldSeam.Second, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
        SRSWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        SRSWeld.Connect(theConnectedObjects, eAssembleLocation.FromLower)
        ResultObjects.Add(SRSWeld)

    End Sub

End Class
