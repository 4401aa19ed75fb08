' Models one diagonal brace between two side rails. It sets the brace ends from setting-out values
' and fixing options, and swaps the brace to a substitute class and section when its angle leaves
' the allowed range. On C-section rails it may add a packing plate at either end. It then creates
' the brace beam with end shortenings and bolts it to the bottom rail always, and to the top rail
' only for quarter-mid braces, using a countersunk fixing through any packer. The instance fields
' m_DiagonalBraceRole and m_PackingPlateRole are rewritten on each call, and each created object
' is appended to ResultObjects.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2

    ''' <summary>
    ''' The sign of multiFactor picks which side's fixing settings apply and scales the bottom-end
    ''' offset in hole pitches. The function returns False when the part was modelled as the
    ''' substitute cleat instead of a brace.
    ''' </summary>
    Private Function CreateSingleTalvedexBrace(ByVal multiFactor As Double, ByVal settingOut As Double, _
                                    ByVal BottomPoint As DSCGEOMCOMLib.Point3d, ByVal TopPoint As DSCGEOMCOMLib.Point3d, ByVal strutType As String, _
                                     ByVal IsQuarterMid As Boolean, ByVal bottomRail As AstSTEELAUTOMATIONLib.StraightBeam, ByVal topRail As AstSTEELAUTOMATIONLib.StraightBeam, _
                                     ByVal forEaves As Boolean, ByVal IsTest As Boolean) As Boolean

        ' Stays True unless the angle check or IsTest turns the part into the substitute cleat. It
        ' is the function's return value.
        Dim useAsBrace As Boolean = True

        ' Distance along the brace Y axis by which an end moves when a packing plate is added. The
        ' plate itself is then placed half of it back.
        Dim dH As Double = 6

        Dim Vector_a As New DSCGEOMCOMLib.Vector3d

        Dim braceCS As DSCGEOMCOMLib.CS3d
        braceCS = New DSCGEOMCOMLib.CS3d
        ' braceCS starts from SystemCS. Its X axis carries the offsets along the rail and its Y
        ' axis carries the packing shift.
        braceCS.setFrom(Me.SystemCS)

        Dim Point_n As New DSCGEOMCOMLib.Point3d
        Dim Point_0 As New DSCGEOMCOMLib.Point3d
        Dim brace As AstSTEELAUTOMATIONLib.StraightBeam

        ' Role names differ by side. With m_RailCount 1 and m_RowCount 2, a negative factor gives
        ' the suffix "#212" and otherwise "#2122", so left and right braces of the same rail and
        ' row get separate roles.
        If multiFactor < 0 Then
            Me.m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(Me.DiagonalBraceRoleName & "#2" & Me.m_RailCount & Me.m_RowCount, AstSTEELAUTOMATIONLib.eClassType.CLASS_STRAIGHT_BEAM, False)
            RoofAntiSagBase1.EnableBeamAttributes(Me.m_DiagonalBraceRole)
        Else
            Me.m_DiagonalBraceRole = ConstructionHelpers.ConstructRole(Me.DiagonalBraceRoleName & "#2" & Me.m_RailCount & Me.m_RowCount & Me.m_RowCount, AstSTEELAUTOMATIONLib.eClassType.CLASS_STRAIGHT_BEAM, False)
            RoofAntiSagBase1.EnableBeamAttributes(Me.m_DiagonalBraceRole)
        End If


        Vector_a.setFrom(braceCS.XAxis)
        Vector_a.Normalize()

        ' The bottom end sits multiFactor hole pitches from BottomPoint along X. For example,
        ' HolesPitchX 50 and multiFactor -1 put Point_n 50 back along the rail.
        Vector_a.Multiply(m_DiagonalBrace.HolesPitchX * multiFactor)
        Point_n.setFrom(BottomPoint)
        Point_n.Add(Vector_a)

        ' Normalizing keeps the sign set by multiFactor, so the top offset runs the same way along
        ' X as the bottom one.
        Vector_a.Normalize()
        ' The top end is offset along X by settingOut less an allowance chosen by fixing type. For
        ' example, settingOut 300, HolesPitchX 50, a standard cleat and multiFactor -1 put Point_0
        ' at TopPoint minus 275 along X. Quarter-mid braces subtract a full pitch.
        If IsQuarterMid Then
            Vector_a.Multiply((settingOut - m_DiagonalBrace.HolesPitchX))
        Else
            ' If the fixing string matches none of the three values, Vector_a stays a unit vector
            ' and the top end moves only one unit from TopPoint.
            If multiFactor < 0 Then
                If Me.SideDiagonalBraceTopFixingLeft = "RailCleatStandard" Then
                    Vector_a.Multiply((settingOut - m_DiagonalBrace.HolesPitchX / 2))
                ElseIf Me.SideDiagonalBraceTopFixingLeft = "RailCleatNonStandard" Then
                    Vector_a.Multiply((settingOut - Me.SideDiagonalBraceBoltPositionXLeft))
                ElseIf Me.SideDiagonalBraceTopFixingLeft = "RailCleatFirewall" Then
                    ' Small angle diagonal braces are not wanted
                    Vector_a.Multiply((settingOut - 67.0))
                End If
            Else
                If Me.SideDiagonalBraceTopFixingRight = "RailCleatStandard" Then
                    Vector_a.Multiply((settingOut - m_DiagonalBrace.HolesPitchX / 2))
                ElseIf Me.SideDiagonalBraceTopFixingRight = "RailCleatNonStandard" Then
                    Vector_a.Multiply((settingOut - Me.SideDiagonalBraceBoltPositionXRight))
                ElseIf Me.SideDiagonalBraceTopFixingRight = "RailCleatFirewall" Then
                    ' Small angle diagonal braces are not wanted
                    Vector_a.Multiply((settingOut - 67.0))
                End If
            End If
        End If
        Point_0.setFrom(TopPoint)
        Point_0.Add(Vector_a)

        Dim brace_angle As Double = 0

        Dim braceClass As String = m_DiagonalBrace.ClassName
        Dim braceSection As String = m_DiagonalBrace.SectionName

        ' Eaves braces skip the angle test, so they keep the brace class and section and return
        ' True.
        If forEaves = False Then
            'Check the angle
            Vector_a = Point_0.Subtract(Point_n)
            ' The angle is converted from radians to degrees. Folding values above 90 makes the
            ' check independent of direction, so 120 degrees becomes 60.
            brace_angle = Vector_a.GetAngle(Me.SystemCS.XAxis)
            brace_angle = brace_angle * 180 / Math.PI
            If brace_angle > 90 Then
                brace_angle = 180 - brace_angle
            End If
            ' Out-of-range braces are still created, but with the cleat class and the
            ' "MET-Unavailable" section, and the function then returns False.
            If (brace_angle < MinAngleOfDiagonalBrace) OrElse (brace_angle > MaxAngleOfDiagonalBrace) Then
                useAsBrace = False
                ' If the angle is too small then these braces are illegal - however they are required for fixings but we model them as different steelwork
                braceClass = "Talvedex Purlin Cleat"
                braceSection = "MET-Unavailable"
            ElseIf IsTest Then
                useAsBrace = False
                ' If the angle is too small then these braces are illegal - however they are required for fixings but we model them as different steelwork
                braceClass = "Talvedex Purlin Cleat"
                braceSection = "MET-Unavailable"
            End If
        End If

        Dim Rail_0_cs As DSCGEOMCOMLib.CS3d
        Rail_0_cs = New DSCGEOMCOMLib.CS3d

        ' These flags record whether a packer was made at the bottom or top end. They later select
        ' the countersunk, packed bolt layout.
        Dim packingPOne As Boolean = False
        Dim packingPTwo As Boolean = False

        Dim countersunkBoltRole As AstSTEELAUTOMATIONLib.Role
        ' The countersunk bolt role is built on every call, but only the packed bolt branches use
        ' it.
        countersunkBoltRole = ConstructionHelpers.ConstructRole("Bolt#99", AstSTEELAUTOMATIONLib.eClassType.CLASS_BOLT, False)
        RoofAntiSagBase1.EnableBoltAttributes(countersunkBoltRole)

        Dim bottomPacker As AstSTEELAUTOMATIONLib.StraightBeam = Nothing
        Dim topPacker As AstSTEELAUTOMATIONLib.StraightBeam = Nothing

        Dim packingMidPoint As New DSCGEOMCOMLib.Point3d
        Dim packingMidPointBelow As New DSCGEOMCOMLib.Point3d

        ' A bottom packer is considered only on the first rail of a C-section run, only when the
        ' flush-web setting covers the bottom, and only if CheckRailFlange returns False for the
        ' bottom rail at TopPoint.
        If (Me.m_RailCount = 0) AndAlso Me.IsCSection Then
            ' Fixings at the bottom due to ties from the bottom
            If Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Bottom" Then
                If CheckRailFlange(braceCS, bottomRail, TopPoint, Me.RailData.Height - (Me.RailData.GaugeLine1 + Me.m_DiagonalBrace.OffsetZ), 3) = False Then
                    Vector_a.setFrom(braceCS.YAxis)
                    Vector_a.Normalize()

                    Vector_a.Multiply(dH)
                    ' Moving Point_n here also moves the brace start, because the brace is created
                    ' from Point_n further down.
                    Point_n.Add(Vector_a)
                    packingMidPoint.setFrom(Point_n)
                    packingMidPointBelow.setFrom(Point_n)
                    Vector_a.setFrom(Me.SystemCS.ZAxis)
                    Vector_a.Normalize()
                    Vector_a.Multiply(Me.RailData.GaugeLine2 / -2)
                    ' The packer runs along Z. It is first shifted -GaugeLine2/2 from the moved
                    ' end, then its two ends go -(GaugeLine2+60)/2 and +(GaugeLine2+60)/2. With
                    ' GaugeLine2 60 the ends lie at -90 and +30, a length of 120.
                    packingMidPoint.Add(Vector_a)
                    packingMidPointBelow.Add(Vector_a)
                    'need to check with the length so we don t overlap the part
                    Vector_a.Normalize()
                    Vector_a.Multiply((Me.RailData.GaugeLine2 + 60) / 2)
                    packingMidPoint.Add(Vector_a)
                    Vector_a.Multiply(-1)
                    packingMidPointBelow.Add(Vector_a)
                    Vector_a.setFrom(braceCS.YAxis)
                    Vector_a.Normalize()
                    ' Shifting both ends by -dH/2 places the packer 3 along Y, between the
                    ' original end and the moved brace start.
                    Vector_a.Multiply(dH / -2)
                    packingMidPoint.Add(Vector_a)
                    packingMidPointBelow.Add(Vector_a)

                    Rail_0_cs.setFrom(braceCS)
                    ' Two quarter turns orient the packer section relative to the brace axes.
                    Rail_0_cs.RotateCSAroundY(Math.PI / 2)
                    Rail_0_cs.RotateCSAroundX(Math.PI / 2)
                    ' m_PackingPlateRole is overwritten by each packer, while the plates
                    ' themselves stay in bottomPacker and topPacker for bolting.
                    Me.m_PackingPlateRole = ConstructionHelpers.ConstructRole(Me.PackingPlateRoleName & "#10" & Me.m_RailCount & Me.m_RowCount, AstSTEELAUTOMATIONLib.eClassType.CLASS_STRAIGHT_BEAM, False)
                    RoofAntiSagBase1.EnableBeamAttributes(Me.m_PackingPlateRole)
                    'Create the packing plate as the inital start of the diagonal assembly - fixing to the rail below
                    bottomPacker = Me.ThisJoint.CreateStraightBeam(Me.m_StrutData.RidgeCleatClassName, Me.m_StrutData.RidgeCleatSectionName, Me.m_PackingPlateRole, packingMidPoint, packingMidPointBelow, Rail_0_cs)
                    bottomPacker.Material = Me.PackingPlateMaterial
                    bottomPacker.Coating = Me.PackingPlateCoating
                    bottomPacker.Denotation = Me.PackingPlateName
                    bottomPacker.Note = Me.PackingPlateOthers
                    If Me.PackingPlateCommodity <> "" Then
                        bottomPacker.ItemNumber = Me.PackingPlateCommodity
                    End If
                    Me.ResultObjects.Add(bottomPacker)
                    packingPOne = True
                End If
            End If
        End If

        ' A top packer needs all of these: a quarter-mid brace on rail index NumberOfRails - 2 of
        ' a C-section run, a flush-web setting covering the top, not both an eaves beam and an
        ' eaves hanger strut, and CheckRailFlange returning False.
        If (IsQuarterMid AndAlso (Me.m_RailCount = Me.NumberOfRails - 2) AndAlso Me.IsCSection) Then
            ' Fixings at the bottom due to ties from the bottom
            If Me.SideRailFlushWeb = "Both" OrElse Me.SideRailFlushWeb = "Top" Then
                If (Me.IsEavesBeam = False OrElse Me.EavesHangerStrut = False) Then
                    If CheckRailFlange(braceCS, topRail, BottomPoint, Me.RailData.Height - (Me.RailData.GaugeLine1 + Me.m_DiagonalBrace.OffsetZ), 3) = False Then
                        Vector_a.setFrom(braceCS.YAxis)
                        Vector_a.Normalize()

                        ' Mirrors the bottom case. The top end moves -dH along Y and the packer
                        ' ends move back +dH/2, so with dH 6 the packer sits 3 from the new end.
                        Vector_a.Multiply(dH * -1)
                        Point_0.Add(Vector_a)
                        packingMidPoint.setFrom(Point_0)
                        packingMidPointBelow.setFrom(Point_0)
                        Vector_a.setFrom(Me.SystemCS.ZAxis)
                        Vector_a.Normalize()
                        Vector_a.Multiply(Me.RailData.GaugeLine2 / -2)
                        packingMidPoint.Add(Vector_a)
                        packingMidPointBelow.Add(Vector_a)
                        'need to check with the length so we don t overlap the part
                        Vector_a.Normalize()
                        Vector_a.Multiply((Me.RailData.GaugeLine2 + 60) / 2)
                        packingMidPoint.Add(Vector_a)
                        Vector_a.Multiply(-1)
                        packingMidPointBelow.Add(Vector_a)
                        Vector_a.setFrom(braceCS.YAxis)
                        Vector_a.Normalize()
                        Vector_a.Multiply(dH / 2)
                        packingMidPoint.Add(Vector_a)
                        packingMidPointBelow.Add(Vector_a)

                        Rail_0_cs.setFrom(braceCS)
                        Rail_0_cs.RotateCSAroundY(Math.PI / 2)
                        Rail_0_cs.RotateCSAroundX(Math.PI / 2)
                        ' Repeating m_RowCount makes this role name differ from the bottom
                        ' packer's name for the same rail and row.
                        Me.m_PackingPlateRole = ConstructionHelpers.ConstructRole(Me.PackingPlateRoleName & "#10" & Me.m_RailCount & Me.m_RowCount & Me.m_RowCount, AstSTEELAUTOMATIONLib.eClassType.CLASS_STRAIGHT_BEAM, False)
                        RoofAntiSagBase1.EnableBeamAttributes(Me.m_PackingPlateRole)
                        'Create the packing plate as the inital start of the diagonal assembly - fixing to the rail below
                        topPacker = Me.ThisJoint.CreateStraightBeam(Me.m_StrutData.RidgeCleatClassName, Me.m_StrutData.RidgeCleatSectionName, Me.m_PackingPlateRole, packingMidPoint, packingMidPointBelow, Rail_0_cs)
                        topPacker.Material = Me.PackingPlateMaterial
                        topPacker.Coating = Me.PackingPlateCoating
                        topPacker.Denotation = Me.PackingPlateName
                        topPacker.Note = Me.PackingPlateOthers
                        If Me.PackingPlateCommodity <> "" Then
                            topPacker.ItemNumber = Me.PackingPlateCommodity
                        End If
                        Me.ResultObjects.Add(topPacker)
                        packingPTwo = True
                    End If
                End If
            End If
        End If

        ' The brace uses the possibly moved end points and the possibly substituted class and
        ' section. It is marked as the main part of its assembly with the lot or phase set.
        brace = Me.ThisJoint.CreateStraightBeam(braceClass, braceSection, m_DiagonalBraceRole, Point_n, Point_0, braceCS)
        brace.Material = Me.DiagonalBraceMaterial
        brace.Coating = Me.DiagonalBraceCoating
        brace.Denotation = Me.DiagonalBraceName
        brace.Note = Me.DiagonalBraceOthers
        If Me.DiagonalBraceCommodity <> "" Then
            brace.ItemNumber = Me.DiagonalBraceCommodity
        End If
        brace.IsMainPart = True
        brace.MainPartPrefix = Me.DiagonalBracePrefix
        brace.Assembly = Me.LotOrPhase
        Me.ResultObjects.Add(brace)

        Dim Shortening As AstSTEELAUTOMATIONLib.BeamShortening

        Dim Plane_0 As New DSCGEOMCOMLib.plane
        Dim Point_1 As New DSCGEOMCOMLib.Point3d

        ' The start cut plane lies ShortenAtStart along the brace from Point_n, with its normal
        ' pointing toward the top end.
        Vector_a.setFrom(Point_0.Subtract(Point_n))
        Vector_a.Normalize()
        Vector_a.Multiply(m_DiagonalBrace.ShortenAtStart)

        Point_1.setFrom(Point_n)
        Point_1.Add(Vector_a)
        Plane_0.CreateFromPointAndNormal(Point_1, Vector_a)
        Shortening = brace.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BeamStart, Plane_0)
        Me.ResultObjects.Add(Shortening)

        Vector_a.Normalize()
        ' The end cut plane lies ShortenAtEnd back from Point_0, with its normal pointing back
        ' toward the start.
        Vector_a.Multiply(m_DiagonalBrace.ShortenAtEnd * -1)
        Point_1.setFrom(Point_0)
        Point_1.Add(Vector_a)
        Plane_0.CreateFromPointAndNormal(Point_1, Vector_a)
        Shortening = brace.addBeamShortening(AstSTEELAUTOMATIONLib.eBeamEnd.BeamEnd, Plane_0)
        Me.ResultObjects.Add(Shortening)

        Dim bolt_0 As AstSTEELAUTOMATIONLib.Bolt
        Dim bolt_n As AstSTEELAUTOMATIONLib.Bolt

        Dim Array_0_n As AstSTEELAUTOMATIONLib.AstObjectsArr


        ' Only quarter-mid braces are bolted to topRail in this method.
        If IsQuarterMid Then
            '******************** IF WE ARE CONNECTING TO A RAIL AND PACKER ****************************
            Point_1.setFrom(Point_0)
            Rail_0_cs.setFrom(braceCS)
            Rail_0_cs.Origin = Point_1
            ' The top bolt frame turns -90 degrees about X while the bottom one turns +90, in step
            ' with the opposite-signed packer shifts.
            Rail_0_cs.RotateCSAroundX(-Math.PI / 2)
            '***********************************************************************
            If packingPTwo Then
                ' With a packer, the bolt frame moves GaugeLine2/2 along its Y axis. A countersunk
                ' group with GaugeLine2 spacing and counts 1 and 2 is then made, in place of the
                ' single bolt of the unpacked branch.
                Vector_a.Create(0, Me.RailData.GaugeLine2 / 2, 0)
                Rail_0_cs.TranslateCS(Vector_a)
                bolt_0 = Me.ThisJoint.CreateBoltInfinitMid(countersunkBoltRole, Me.BoltsGrade, "CSK", 0, Me.RailData.GaugeLine2, 1, 2, m_DiagonalBrace.BoltsDiameter, Rail_0_cs)
                bolt_0.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.byThisSideObjects
                bolt_0.BoltSet = Me.BoltsAssembly
                bolt_0.SetHoleTolerance(2.0, True)
                bolt_0.BindingLengthAddition = 6.0
                Array_0_n = Me.ThisJoint.CreateObjectsArray()
                Array_0_n.Add(brace)
                Array_0_n.Add(topRail)
                Array_0_n.Add(topPacker)
                ' The bolt connects brace, rail and packer together.
                bolt_0.Connect(Array_0_n, AstSTEELAUTOMATIONLib.eAssembleLocation.byThisSideObjects)
                Me.ResultObjects.Add(bolt_0)

                'Change the holes - define parameters and use existing routine
                Dim holeDef As AstSTEELAUTOMATIONLib.BoltHoleDefinition
                holeDef = ThisJoint.CreateBoltHoleParameter()
                holeDef.HoleType = AstSTEELAUTOMATIONLib.eHoleType.VSOT
                holeDef.HoleTolerance = 2.0
                holeDef.HoleHeadDiameter = m_DiagonalBrace.BoltsDiameter * 2
                ' For a 12 bolt, the head diameter is 24 and the sunk depth is (24 - 12 - 2) / 2 =
                ' 5.
                holeDef.HoleSunkDepth = (((m_DiagonalBrace.BoltsDiameter * 2.0) - m_DiagonalBrace.BoltsDiameter) - 2) / 2
                holeDef.HoleAlpha_e = 90
                bolt_0.ChangeHole(topRail, holeDef)
                ' Change the packed hole - which should be larger without a cone than above
                holeDef.HoleType = AstSTEELAUTOMATIONLib.eHoleType.VLOT
                ' The packer hole tolerance shrinks as the bolt grows: 20 for a 12 bolt and 16 for
                ' a 16 bolt. This gives the packer a larger hole than the rail.
                holeDef.HoleTolerance = 32.0 - m_DiagonalBrace.BoltsDiameter
                bolt_0.ChangeHole(topPacker, holeDef)
            Else
                ' The unpacked fixing uses the instance bolt role and type, with a single bolt
                ' through brace and rail only.
                bolt_0 = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, Me.BoltsGrade, Me.BoltsType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, Rail_0_cs)
                bolt_0.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.byThisSideObjects
                bolt_0.BoltSet = Me.BoltsAssembly
                bolt_0.SetHoleTolerance(2.0, True)
                bolt_0.BindingLengthAddition = 6.0
                Array_0_n = Me.ThisJoint.CreateObjectsArray()
                Array_0_n.Add(brace)
                Array_0_n.Add(topRail)
                bolt_0.Connect(Array_0_n, AstSTEELAUTOMATIONLib.eAssembleLocation.byThisSideObjects)
                Me.ResultObjects.Add(bolt_0)
            End If
        End If

        '******************** IF WE ARE CONNECTING TO A RAIL AND PACKER UNDER THE RAIL - If there is slack in the holes we can move the diagonal in the web direction ****************************
        Point_1.setFrom(Point_n)
        ' The bottom end is always bolted to bottomRail, whether packed or not.
        Rail_0_cs.setFrom(braceCS)
        Rail_0_cs.Origin = Point_1
        Rail_0_cs.RotateCSAroundX(Math.PI / 2)

        If packingPOne Then
            ' The packed bottom bolt frame shifts -GaugeLine2/2, the opposite sign of the top
            ' case.
            Vector_a.Create(0, Me.RailData.GaugeLine2 / -2, 0)
            Rail_0_cs.TranslateCS(Vector_a)
            bolt_n = Me.ThisJoint.CreateBoltInfinitMid(countersunkBoltRole, Me.BoltsGrade, "CSK", 0, Me.RailData.GaugeLine2, 1, 2, m_DiagonalBrace.BoltsDiameter, Rail_0_cs)
            bolt_n.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.byThisSideObjects
            bolt_n.BoltSet = Me.BoltsAssembly
            bolt_n.SetHoleTolerance(2.0, True)
            bolt_n.BindingLengthAddition = 6.0
            Array_0_n = Me.ThisJoint.CreateObjectsArray()
            Array_0_n.Add(brace)
            Array_0_n.Add(bottomRail)
            Array_0_n.Add(bottomPacker)
            bolt_n.Connect(Array_0_n, AstSTEELAUTOMATIONLib.eAssembleLocation.byThisSideObjects)
            Me.ResultObjects.Add(bolt_n)

            'Change the holes
            Dim holeDef As AstSTEELAUTOMATIONLib.BoltHoleDefinition
            holeDef = ThisJoint.CreateBoltHoleParameter()
            holeDef.HoleType = AstSTEELAUTOMATIONLib.eHoleType.VSOT
            holeDef.HoleTolerance = 2.0
            holeDef.HoleHeadDiameter = m_DiagonalBrace.BoltsDiameter * 2
            holeDef.HoleSunkDepth = (((m_DiagonalBrace.BoltsDiameter * 2.0) - m_DiagonalBrace.BoltsDiameter) - 2) / 2
            holeDef.HoleAlpha_e = 90
            ' The rail gets the countersunk hole and the packer the larger one, with the same
            ' numbers as at the top.
            bolt_n.ChangeHole(bottomRail, holeDef)
            ' Change the packed one to have a larger hole
            holeDef.HoleType = AstSTEELAUTOMATIONLib.eHoleType.VLOT
            holeDef.HoleTolerance = 32.0 - m_DiagonalBrace.BoltsDiameter
            bolt_n.ChangeHole(bottomPacker, holeDef)
        Else
            bolt_n = Me.ThisJoint.CreateBoltInfinitMid(Me.m_BoltsRole, Me.BoltsGrade, Me.BoltsType, 0, 0, 1, 1, m_DiagonalBrace.BoltsDiameter, Rail_0_cs)
            bolt_n.AssemblyLocation = AstSTEELAUTOMATIONLib.eAssembleLocation.byThisSideObjects
            bolt_n.BoltSet = Me.BoltsAssembly
            bolt_n.SetHoleTolerance(2.0, True)
            bolt_n.BindingLengthAddition = 6.0
            Array_0_n = Me.ThisJoint.CreateObjectsArray()
            Array_0_n.Add(brace)
            Array_0_n.Add(bottomRail)
            bolt_n.Connect(Array_0_n, AstSTEELAUTOMATIONLib.eAssembleLocation.byThisSideObjects)
            Me.ResultObjects.Add(bolt_n)
        End If
        ' Callers get False whenever the part was made as the substitute cleat.
        Return useAsBrace
    End Function

End Class
