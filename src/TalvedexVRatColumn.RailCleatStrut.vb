' Builds one strut with a cleat at each end between two members on one side of the column. For a
' normal strut the members are the rail at m_RailCount and the next rail; for an eaves strut they
' are the last rail and the eaves beam. CreateRailCleatStrut finds the two attachment points by
' casting a side-Y axis through the first member and then through the second. It places a cleat at
' each point and bolts each cleat either to a nearby rail bolt or, at the eaves, to a newly
' created bolt. It then builds the strut, cuts both of its ends with planes and welds strut and
' cleats together in the shop; every created object is appended to m_ResultObjects. The caller
' sets m_RailCount beforehand, bolts found for plain cleats are cached per rail index in
' m_StrutFixingBolts, and the role fields are overwritten on every call.
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports ASBaseLibrary

Partial Public Class TalvedexVRatColumn
    Inherits ASBaseLibrary.VCRAtColumnBase1

#Region "CreateRailCleatStrut"
    ''' <summary>
    ''' settingOut is the distance along system X from the m_SystemCS origin to the strut line,
    ''' before the railGap correction. IsEavesStrut switches the second member to the eaves beam and
    ''' the second cleat to a dropped cleat with its own new bolt.
    ''' </summary>
    Private Sub CreateRailCleatStrut(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut, Optional ByVal IsEavesStrut As Boolean = False)
        ' Sign applied to the hand-dependent X offsets below: 1 normally and -1 when
        ' VRatColumnChangeHanding is set. A Cleat.Offset of 20 therefore moves a cleat -20 along
        ' system X on one hand and +20 on the other.
        Dim lInvertion As Integer = 1
        If VRatColumnChangeHanding Then
            lInvertion = -1
        End If

        'INITIALIZATIONS
        Dim CleatThickness As Double = 0
        ' RailCleatThickness belongs to the first end and CleatThickness to the second end. Each
        ' stays 0 when its end finds no bolt or takes the eaves path, and both later feed the
        ' strut's end cuts.
        Dim RailCleatThickness As Double = 0
        Dim lSelObjs As AstObjectsArr
        Dim lEavesBeam As StraightBeam

        ' Handing picks the side. When it is changed, the right eaves beam, right rails and right
        ' rail count are used; otherwise the left ones. All later hits and bolt searches read
        ' these three locals.
        Dim lSelfNumberOfRails As Integer
        If Me.VRatColumnChangeHanding Then
            lEavesBeam = Me.m_RightEavesBeam
            lSelObjs = Me.m_RightSideRails
            lSelfNumberOfRails = Me.NumberOfRightRails
        Else
            lEavesBeam = Me.m_LeftEavesBeam
            lSelObjs = Me.m_LeftSideRails
            lSelfNumberOfRails = Me.NumberOfLeftRails
        End If
        Dim railGap As Double

        ' railGap is subtracted from settingOut when the side CS origin is moved. For example,
        ' settingOut 500 with HolesPitch_X 70 on a non-Wide face gives 500 - 35 = 465 normally and
        ' 500 + 35 = 535 with changed handing. A Wide face gives 500 either way.
        If Me.VRatColumnFixingFace = "Wide" Then
            railGap = 0
        Else
            railGap = strutData.HolesPitch_X / 2
        End If
        If Me.VRatColumnChangeHanding Then
            railGap = -railGap
        End If

        'RESETTING THE SIDE CS
        Dim lSideCS As CS3d = New CS3dClass
        ' The side CS starts as a copy of m_SystemCS and only its origin is moved. Its axes
        ' therefore stay parallel to the system axes, which is why the code below mixes side and
        ' system axes freely.
        lSideCS.setFrom(Me.m_SystemCS)

        'TRANSLATE SIDE CS 
        Dim lVector As Vector3d = New Vector3dClass
        Dim lPoint As Point3d = New Point3dClass
        lVector.setFrom(lSideCS.XAxis)
        lVector.Normalize()
        lVector.Multiply(settingOut - railGap)

        lPoint.setFrom(lSideCS.Origin)
        lPoint.Add(lVector)
        lSideCS.Origin = lPoint

        ' For a normal strut, m_RailCount + 1 must address an existing rail on this side. For an
        ' eaves strut, the side needs at least one rail, since index lSelfNumberOfRails - 1 is
        ' read.
        Dim lFirstMember As StraightBeam
        Dim lSecondMember As StraightBeam
        If IsEavesStrut Then
            lFirstMember = lSelObjs(lSelfNumberOfRails - 1)
            lSecondMember = lEavesBeam
        Else
            lFirstMember = lSelObjs(Me.m_RailCount)
            lSecondMember = lSelObjs(Me.m_RailCount + 1)
        End If
        Dim cleatRDEndPoint As Point3d = New Point3dClass
        Dim cleatRDSecondPoint As Point3d = New Point3dClass

        ' The query point is built in side-local coordinates and then transformed to global by the
        ' side CS matrix. Its local Z is half the rail height less CSRotation; for example, Height
        ' 200 and CSRotation 43 give 100 - 43 = 57.
        cleatRDEndPoint.Create(0, 999999, Me.m_RailData.Height / 2 - strutData.CSRotation)
        cleatRDEndPoint.TransformBy(lSideCS.Matrix3d)

        Dim lAxis As New ASBaseLibrary.Axis(lSideCS.YAxis, cleatRDEndPoint)
        Dim lCleatRDStartPoint As Point3d = New Point3dClass
        ' If the axis misses the uncut body of either member, the rule is cancelled with
        ' CancelRuleException. No part or role has been created by this point.
        If Not lAxis.IntersectWithBeam(lFirstMember, lCleatRDStartPoint, eBodyContext.eBodyUncut, True, False) Then
            Throw New CancelRuleException
        End If
        ' The first hit on lFirstMember becomes the base of a second axis along the same Y
        ' direction, so the second point lies on lSecondMember directly opposite the
        ' first. The two cleat reference points therefore share X and Z and differ only along side
        ' Y.
        cleatRDEndPoint.setFrom(lCleatRDStartPoint)
        If Not (New ASBaseLibrary.Axis(lSideCS.YAxis, cleatRDEndPoint)).IntersectWithBeam(lSecondMember, lCleatRDStartPoint, eBodyContext.eBodyUncut, True, False) Then
            Throw New CancelRuleException
        End If
        ' After the second intersection, lCleatRDStartPoint holds the hit on lSecondMember and is
        ' copied here, while cleatRDEndPoint still holds the first hit. Both points then drop
        ' GaugeLine2/2 along side Z, e.g. 30 for a GaugeLine2 of 60. Every cleat, bolt probe and
        ' the strut are placed from these two points.
        cleatRDSecondPoint.setFrom(lCleatRDStartPoint)
        lVector.setFrom(lSideCS.ZAxis)
        lVector.Normalize()
        lVector.Multiply(Me.m_RailData.GaugeLine2 / -2)
        cleatRDEndPoint.Add(lVector)
        cleatRDSecondPoint.Add(lVector)

        Dim lTempPoint As Point3d = New Point3dClass
        Dim lPoint2 As Point3d = New Point3dClass
        Dim lIntCS As CS3d = New CS3dClass
        ' First-end cleat roles are named StrutEndCleatRoleName followed by "#6" or "#7" and the
        ' rail count, e.g. "#63" and "#73" at rail count 3. Only one of the two is used: the #7
        ' role with changed handing and the #6 role otherwise.
        Me.m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(Me.StrutEndCleatRoleName & "#6" & Me.m_RailCount, eClassType.eStraightBeamObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_LeftStrutEndCleatRole)
        Me.m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(Me.StrutEndCleatRoleName & "#7" & Me.m_RailCount, eClassType.eStraightBeamObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_RightStrutEndCleatRole)

        ' Whatever the names suggest, lRightStrutEndCleat always holds the cleat at the first
        ' member and lLeftStrutEndCleat the one at the second member or eaves beam. The final weld
        ' reads both.
        Dim lRightStrutEndCleat As StraightBeam
        Dim lLeftStrutEndCleat As StraightBeam
        Dim lFixingBolt1 As Bolt
        Dim lFixingBolt2 As Bolt
        Dim lFixingBolt3 As Bolt
        Dim lFixingBolt4 As Bolt
        Dim lConnectObjs As AstObjectsArr = ThisJoint.CreateObjectsArray

        ' The RailCleat3 cleat is built only when the fixing method is "RailCleat3" and
        ' CheckRailFlange passes on lFirstMember at cleatRDSecondPoint. Otherwise the plain cleat
        ' in the Else branch is built. For example, Height 200, GaugeLine1 50 and GaugeLine2 60
        ' give a check distance of 200 - 80 - 10 = 110. The shortening step later repeats the
        ' check with 5 in place of 10.
        If Me.VRatColumnFixingMethod = "RailCleat3" AndAlso CheckRailFlange(lSideCS, lFirstMember, cleatRDSecondPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 10, 3) Then
            lTempPoint.setFrom(cleatRDEndPoint)
            lVector.setFrom(Me.m_SystemCS.ZAxis)
            lVector.Normalize()
            ' Height and GaugeLine1 cancel, so the rise along system Z is GaugeLine2/2 - 1.6 +
            ' CSRotation. With GaugeLine2 60 and CSRotation 43 this is 30 - 1.6 + 43 = 71.4, which
            ' also undoes the GaugeLine2/2 drop applied to the hit point.
            lVector.Multiply(Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 / 2 - 1.6 + strutData.CSRotation - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2))
            lTempPoint.Add(lVector)
            lVector.setFrom(Me.m_SystemCS.XAxis)
            lVector.Normalize()
            lVector.Multiply(-57)
            lTempPoint.Add(lVector)
            lPoint2.setFrom(lTempPoint)
            ' lVector still holds -57 along X, so after normalizing it points -X and multiplying
            ' by -114 turns it to +X. lPoint2 therefore lies 114 along +X from lTempPoint, and the
            ' cleat spans 57 on each side of the hit.
            lVector.Normalize()
            lVector.Multiply(-114)
            lPoint2.Add(lVector)
            lIntCS.setFrom(lSideCS)
            ' The two RailCleat3 cleats are turned -90 and +90 degrees about side X (this one and
            ' the second side's below), so they face each other across the strut.
            lIntCS.RotateCSAroundX(Math.PI / -2)
            ' With changed handing the endpoints are passed in the opposite order, together with
            ' the #7 role, which reverses the cleat's direction.
            If Me.VRatColumnChangeHanding Then
                lRightStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.HoleType, Me.m_RightStrutEndCleatRole, lTempPoint, lPoint2, lIntCS)
            Else
                lRightStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.HoleType, Me.m_LeftStrutEndCleatRole, lPoint2, lTempPoint, lIntCS)
            End If
            ' The cleat takes the StrutEndCleat settings. ItemNumber is set only when the
            ' commodity text is not empty; otherwise it is left as created.
            lRightStrutEndCleat.refAxis = eProfRefAxis.eRefAxisY
            lRightStrutEndCleat.Material = StrutEndCleatMaterial
            lRightStrutEndCleat.Coating = StrutEndCleatCoating
            lRightStrutEndCleat.Denotation = StrutEndCleatName
            lRightStrutEndCleat.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then
                lRightStrutEndCleat.ItemNumber = StrutEndCleatCommodity
            End If
            ' lFixingBolt1 starts as Nothing and is set only through the last argument of
            ' GetNearestBolt.
            lFixingBolt1 = Nothing
            ' The search looks across the left and right rails at this index and can return one
            ' bolt and the other through its last argument. Either may be Nothing.
            ' Where a side has no rail at this index, the strut's own rail stands in for the left one and
            ' the right one is left out.
            lFixingBolt2 = GetNearestBolt(If(Me.m_RailCount < Me.NumberOfLeftRails, Me.m_LeftSideRails(Me.m_RailCount), lFirstMember), strutData.HolesPitch_X / 2, Nothing, True, If(Me.m_RailCount < Me.NumberOfRightRails, Me.m_RightSideRails(Me.m_RailCount), Nothing), lFixingBolt1)
            ' The cleat is shifted only when at least one bolt is found. The thickness query uses
            ' lFixingBolt2 when present and lFixingBolt1 otherwise, probing 2 along system Y from
            ' the first hit.
            If Not lFixingBolt2 Is Nothing OrElse Not lFixingBolt1 Is Nothing Then
                Dim IsSlot As Boolean
                Dim IsCleat As Boolean
                Dim lCleatThickness As Double = 0
                lPoint.setFrom(cleatRDEndPoint)
                lVector.setFrom(Me.m_SystemCS.YAxis)
                lVector.Normalize()
                lVector.Multiply(2)
                lPoint.Add(lVector)

                ' Resolution rule, repeated for each end below. If a slot is reported, the
                ' returned value is kept as is. Otherwise: no cleat gives 0; a cleat whose
                ' reported thickness is under 0.005 falls back to PointRefFactor for a C section
                ' or the rail thickness for any other section; any other reported thickness is
                ' used directly. For example, IsSlot False, IsCleat True and lCleatThickness 6
                ' give 6.
                RailCleatThickness = Me.GetRailCleatThickness(If(lFixingBolt2, lFixingBolt1), lPoint, IsSlot, IsCleat, lCleatThickness)
                If Not IsSlot Then
                    If Not IsCleat Then
                        RailCleatThickness = 0
                    ElseIf lCleatThickness < 0.005 Then
                        If IsCSection Then
                            RailCleatThickness = strutData.PointRefFactor
                        Else
                            RailCleatThickness = Me.m_RailData.Thickness
                        End If
                    Else
                        RailCleatThickness = lCleatThickness
                    End If
                End If

                lVector.setFrom(Me.m_SystemCS.YAxis)
                lVector.Normalize()
                ' The first-side cleat moves along +Y by the resolved thickness, and the second
                ' side's moves along -Y. Each cleat therefore stands off past any existing
                ' rail cleat at its own end.
                lVector.Multiply(RailCleatThickness)
                lPoint.setFrom(lRightStrutEndCleat.StartPoint)
                lPoint.Add(lVector)
                lRightStrutEndCleat.StartPoint = lPoint
                lPoint.setFrom(lRightStrutEndCleat.EndPoint)
                lPoint.Add(lVector)
                lRightStrutEndCleat.EndPoint = lPoint
            End If
            ' Each found bolt is connected to the cleat on site and given a slotted hole in it,
            ' with slot length 25 and tolerance 2. HoleOffset is 42 when CSRotation is exactly 43
            ' and 53 otherwise, less Height - GaugeLine1 - GaugeLine2 - 1.6. For example, Height
            ' 200, GaugeLine1 50 and GaugeLine2 60 give 88.4, so the offset is -46.4 or -35.4.
            If Not lFixingBolt2 Is Nothing Then
                lConnectObjs = ThisJoint.CreateObjectsArray
                lConnectObjs.Add(lRightStrutEndCleat)
                lFixingBolt2.Connect(lConnectObjs, eAssembleLocation.eOnSiteAssembly)
                Dim lHoleParam As BoltHoleDefinition
                lHoleParam = ThisJoint.CreateBoltHoleParameter
                lHoleParam.HoleType = eHoleType.eSlottedHole
                lHoleParam.HoleSlotLength = 25
                lHoleParam.HoleTolerance = 2
                If strutData.CSRotation = 43 Then
                    lHoleParam.HoleOffset = 42 - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 - 1.6)
                Else
                    lHoleParam.HoleOffset = 53 - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 - 1.6)
                End If
                ' The slot direction follows the bolt's orientation: the hole's X direction when
                ' the bolt's X axis is parallel to system Z within the tolerance of 1, and its Z
                ' direction otherwise.
                If lFixingBolt2.cs.XAxis.IsParallelTo(Me.m_SystemCS.ZAxis, 1) Then
                    lHoleParam.HoleDirection = eAxisDirection.eXAxisDir
                Else
                    lHoleParam.HoleDirection = eAxisDirection.eZAxisDir
                End If
                lFixingBolt2.ChangeHole(lRightStrutEndCleat, lHoleParam)
            End If
            ' The other bolt returned by the paired search gets an identical slotted hole in the
            ' same cleat, so the first-end cleat can be held by both bolts.
            If Not lFixingBolt1 Is Nothing Then
                lConnectObjs = ThisJoint.CreateObjectsArray
                lConnectObjs.Add(lRightStrutEndCleat)
                lFixingBolt1.Connect(lConnectObjs, eAssembleLocation.eOnSiteAssembly)
                Dim lHoleParam As BoltHoleDefinition
                lHoleParam = ThisJoint.CreateBoltHoleParameter
                lHoleParam.HoleType = eHoleType.eSlottedHole
                lHoleParam.HoleSlotLength = 25
                lHoleParam.HoleTolerance = 2
                If strutData.CSRotation = 43 Then
                    lHoleParam.HoleOffset = 42 - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 - 1.6)
                Else
                    lHoleParam.HoleOffset = 53 - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 - 1.6)
                End If
                If lFixingBolt1.cs.XAxis.IsParallelTo(Me.m_SystemCS.ZAxis, 1) Then
                    lHoleParam.HoleDirection = eAxisDirection.eXAxisDir
                Else
                    lHoleParam.HoleDirection = eAxisDirection.eZAxisDir
                End If
                lFixingBolt1.ChangeHole(lRightStrutEndCleat, lHoleParam)
            End If
            ' The first-end cleat is added to the results whether or not any bolt was found.
            Me.m_ResultObjects.Add(lRightStrutEndCleat)
        Else
            ' The plain cleat moves -Cleat.Offset * lInvertion along system X from the first hit.
            ' It then spans Cleat.Lenght centred on that point along Z: lVector stays +Z after
            ' normalizing the Lenght/2 step, so -Lenght puts lPoint2 below. For example, Lenght
            ' 100 puts the ends at +50 and -50.
            lTempPoint.setFrom(cleatRDEndPoint)
            lVector.setFrom(m_SystemCS.XAxis)
            lVector.Normalize()
            lVector.Multiply(-strutData.Cleat.Offset * lInvertion)
            lTempPoint.Add(lVector)

            lVector.setFrom(m_SystemCS.ZAxis)
            lVector.Normalize()
            lVector.Multiply(strutData.Cleat.Lenght / 2)
            lTempPoint.Add(lVector)
            lPoint2.setFrom(lTempPoint)
            lVector.Normalize()
            lVector.Multiply(-strutData.Cleat.Lenght)
            lPoint2.Add(lVector)

            ' Both cleat ends then move along side Z by CSRotation - (Height - GaugeLine1 -
            ' GaugeLine2). For example, CSRotation 43, Height 200, GaugeLine1 50 and GaugeLine2 60
            ' give 43 - 90 = -47.
            lVector.setFrom(lSideCS.ZAxis)
            lVector.Normalize()
            lVector.Multiply(strutData.CSRotation - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2))
            lTempPoint.Add(lVector)
            lPoint2.Add(lVector)

            lIntCS.setFrom(lSideCS)
            ' A quarter turn about side Z orients the plain cleat's section.
            lIntCS.RotateCSAroundZ(Math.PI / 2)
            If Me.VRatColumnChangeHanding Then
                lRightStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, Me.m_RightStrutEndCleatRole, lPoint2, lTempPoint, lIntCS)
            Else
                lRightStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, Me.m_LeftStrutEndCleatRole, lTempPoint, lPoint2, lIntCS)
            End If
            lRightStrutEndCleat.refAxis = eProfRefAxis.eRefAxisY
            lRightStrutEndCleat.Material = StrutEndCleatMaterial
            lRightStrutEndCleat.Coating = StrutEndCleatCoating
            lRightStrutEndCleat.Denotation = StrutEndCleatName
            lRightStrutEndCleat.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then
                lRightStrutEndCleat.ItemNumber = StrutEndCleatCommodity
            End If

            ' Bolts are cached per rail index in m_StrutFixingBolts. A bolt found once is reused
            ' by any later call that reaches the same index, and the second side stores its bolt
            ' under m_RailCount + 1.
            If Me.m_StrutFixingBolts(Me.m_RailCount) Is Nothing Then
                ' On a cache miss the search runs on lFirstMember near the first hit, with no
                ' paired rail, so only lFixingBolt2 can come back.
                lFixingBolt2 = Me.GetNearestBolt(lFirstMember, strutData.HolesPitch_X / 2, cleatRDEndPoint, False, Nothing, Nothing)
            Else
                lFixingBolt2 = Me.m_StrutFixingBolts(Me.m_RailCount)
            End If

            ' With no bolt, the cleat stays where it was placed, gets no hole, and nothing is
            ' written to the cache.
            If Not lFixingBolt2 Is Nothing Then
                Dim IsSlot As Boolean
                Dim IsCleat As Boolean
                Dim lCleatThickness As Double = 0
                lPoint.setFrom(cleatRDEndPoint)
                lVector.setFrom(Me.m_SystemCS.YAxis)
                lVector.Normalize()
                lVector.Multiply(2)
                lPoint.Add(lVector)

                RailCleatThickness = Me.GetRailCleatThickness(lFixingBolt2, lPoint, IsSlot, IsCleat, lCleatThickness)
                If Not IsSlot Then
                    If Not IsCleat Then
                        RailCleatThickness = 0
                    ElseIf lCleatThickness < 0.005 Then
                        If IsCSection Then
                            RailCleatThickness = strutData.PointRefFactor
                        Else
                            RailCleatThickness = Me.m_RailData.Thickness
                        End If
                    Else
                        RailCleatThickness = lCleatThickness
                    End If
                End If

                ' As in the RailCleat3 branch, the cleat shifts along +Y by the resolved
                ' thickness.
                lVector.setFrom(Me.m_SystemCS.YAxis)
                lVector.Normalize()
                lVector.Multiply(RailCleatThickness)
                lPoint.setFrom(lRightStrutEndCleat.StartPoint)
                lPoint.Add(lVector)
                lRightStrutEndCleat.StartPoint = lPoint
                lPoint.setFrom(lRightStrutEndCleat.EndPoint)
                lPoint.Add(lVector)
                lRightStrutEndCleat.EndPoint = lPoint

                ' The bolt connects on site with a slotted hole of length 25 and tolerance 2.
                ' Unlike the RailCleat3 branch, no HoleOffset is set here.
                lConnectObjs = ThisJoint.CreateObjectsArray
                lConnectObjs.Add(lRightStrutEndCleat)
                lFixingBolt2.Connect(lConnectObjs, eAssembleLocation.eOnSiteAssembly)
                Dim lHoleParam As BoltHoleDefinition
                lHoleParam = ThisJoint.CreateBoltHoleParameter
                lHoleParam.HoleType = eHoleType.eSlottedHole
                lHoleParam.HoleSlotLength = 25
                lHoleParam.HoleTolerance = 2
                If lFixingBolt2.cs.XAxis.IsParallelTo(Me.m_SystemCS.ZAxis, 1) Then
                    lHoleParam.HoleDirection = eAxisDirection.eXAxisDir
                Else
                    lHoleParam.HoleDirection = eAxisDirection.eZAxisDir
                End If
                lFixingBolt2.ChangeHole(lRightStrutEndCleat, lHoleParam)
                ' Writing the bolt to the cache lets a later call at the same rail index reuse it
                ' instead of searching again.
                Me.m_StrutFixingBolts(Me.m_RailCount) = lFixingBolt2
            End If

            Me.m_ResultObjects.Add(lRightStrutEndCleat)
        End If

        'CREATE SECOND END CLEAT
        Me.m_LeftStrutEndCleatRole = ConstructionHelpers.ConstructRole(Me.StrutEndCleatRoleName & "#6" & Me.m_RailCount & Me.m_RailCount, eClassType.eStraightBeamObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_LeftStrutEndCleatRole)
        Me.m_RightStrutEndCleatRole = ConstructionHelpers.ConstructRole(Me.StrutEndCleatRoleName & "#7" & Me.m_RailCount & Me.m_RailCount, eClassType.eStraightBeamObject, False)
        RoofAntiSagBase1.EnableBeamAttributes(Me.m_RightStrutEndCleatRole)
        Dim lProjectionPlane As plane = New planeClass
        Dim lBreakProjectionPoint As Point3d = New Point3dClass
        Dim BreakProjectionPlane As Boolean = False

        ' At the eaves end a dropped cleat, made from the DroppedCleat class and section, is fixed
        ' by a newly created bolt through the cleat and the eaves beam, instead of a search for an
        ' existing bolt.
        If IsEavesStrut Then
            Dim lBoltPoint As Point3d = New Point3dClass
            lTempPoint.setFrom(cleatRDSecondPoint)
            lVector.setFrom(Me.m_SystemCS.XAxis)
            lVector.Normalize()
            lVector.Multiply(-strutData.Cleat.Offset * lInvertion)
            lTempPoint.Add(lVector)
            lVector.setFrom(lSideCS.ZAxis)
            lVector.Normalize()
            ' Height and GaugeLine1 cancel, so the rise is GaugeLine2/2 + CSRotation, e.g. 30 + 43
            ' = 73 for GaugeLine2 60 and CSRotation 43. This puts the point CSRotation above the
            ' undropped eaves hit. lBoltPoint records it before the cleat ends move away.
            lVector.Multiply(Me.m_RailData.Height - (Me.m_RailData.GaugeLine1 + Me.m_RailData.GaugeLine2 / 2) + strutData.CSRotation - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2))
            lTempPoint.Add(lVector)
            lBoltPoint.setFrom(lTempPoint)
            lVector.Normalize()
            ' After normalizing the -11 step, lVector points -Z, so lPoint2 ends 84 further down.
            ' The cleat therefore runs from 11 to 95 below lBoltPoint.
            lVector.Multiply(-11)
            lTempPoint.Add(lVector)
            lPoint2.setFrom(lTempPoint)
            lVector.Normalize()
            lVector.Multiply(84)
            lPoint2.Add(lVector)
            lIntCS.setFrom(lSideCS)
            ' Two quarter turns, first about side Y and then about side X, orient the dropped
            ' cleat.
            lIntCS.RotateCSAroundY(Math.PI / 2)
            lIntCS.RotateCSAroundX(Math.PI / 2)
            If Me.VRatColumnChangeHanding Then
                lLeftStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName, strutData.DroppedCleatSectionName, Me.m_RightStrutEndCleatRole, lTempPoint, lPoint2, lIntCS)
            Else
                lLeftStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.DroppedCleatClassName, strutData.DroppedCleatSectionName, Me.m_LeftStrutEndCleatRole, lPoint2, lTempPoint, lIntCS)
            End If
            lLeftStrutEndCleat.refAxis = eProfRefAxis.eRefAxisY
            lLeftStrutEndCleat.Material = StrutEndCleatMaterial
            lLeftStrutEndCleat.Coating = StrutEndCleatCoating
            lLeftStrutEndCleat.Denotation = StrutEndCleatName
            lLeftStrutEndCleat.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then
                lLeftStrutEndCleat.ItemNumber = StrutEndCleatCommodity
            End If

            ' The bolt sits 37 * lInvertion along system X and 55 down along Z from lBoltPoint. A
            ' depth of 55 lies inside the cleat's 11-to-95 span.
            lVector.setFrom(Me.m_SystemCS.XAxis)
            lVector.Normalize()
            lVector.Multiply(37 * lInvertion)
            lBoltPoint.Add(lVector)
            lVector.setFrom(Me.m_SystemCS.ZAxis)
            lVector.Normalize()
            lVector.Multiply(-55)
            lBoltPoint.Add(lVector)
            lIntCS.setFrom(lSideCS)
            lIntCS.Origin = lBoltPoint
            lIntCS.RotateCSAroundX(Math.PI / -2)
            ' The new bolt uses the bolt role, grade, type and the strut's bolt diameter, is
            ' marked for site assembly with BoltsAssembly as its set, and has its hole tolerance
            ' set to 2.
            lFixingBolt3 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 0, 40, 1, 2, strutData.BoltDiameter, lIntCS)
            lFixingBolt3.AssemblyLocation = eAssembleLocation.eOnSiteAssembly
            lFixingBolt3.BoltSet = BoltsAssembly
            lFixingBolt3.SetHoleTolerance(2, True)
            lPoint.setFrom(lIntCS.Origin)
            lPoint.TransformBy(lSideCS.Matrix3d.Inverse)
            lVector.Create(lPoint.x, 0, 0)
            lVector.Multiply(-2)
            lIntCS.TranslateCS(lVector)

            ' When enabled, a matching round-hole pattern goes into the opposite eaves beam, moved
            ' a further HolesPitch_X * lInvertion along X. The hole diameter is BoltDiameter + 2,
            ' e.g. 14 for a 12 bolt. The hole is added to the results, and no bolt is connected
            ' through it here.
            If VRCCreateOppositeHolesOnEavesBeam Then
                Dim lHoleRole As Role = ConstructionHelpers.ConstructRole("Hole#11", eClassType.eHoleObject, False)
                Dim lOppositeEavesBeam As StraightBeam
                If Me.VRatColumnChangeHanding Then
                    lOppositeEavesBeam = Me.m_LeftEavesBeam
                Else
                    lOppositeEavesBeam = Me.m_RightEavesBeam
                End If
                lVector.setFrom(Me.m_SystemCS.XAxis)
                lVector.Normalize()
                lVector.Multiply(strutData.HolesPitch_X * lInvertion)
                lBoltPoint.Add(lVector)
                lIntCS.Origin = lBoltPoint
                Dim lHole As Hole = lOppositeEavesBeam.CreateHolePattern(lHoleRole, eHoleType.eRoundHole, ePatternArranger.eRectangularArranger, strutData.BoltDiameter + 2, eBeamEnd.eNoBeamEnd, lIntCS)
                ' The hole pattern uses the same arrangement values as lFixingBolt3 above, so
                ' the holes on the opposite eaves beam match the bolt pattern.
                lHole.SetRectangularArrangerInfo(0, 40, 1, 2)
                Me.m_ResultObjects.Add(lHole)
            End If

            ' The bolt connects the dropped cleat and the eaves beam on the current hand: the
            ' right eaves beam with changed handing and the left one otherwise. Only the cleat
            ' gets a slotted hole, with offset -2.
            If Not lFixingBolt3 Is Nothing Then
                lConnectObjs = ThisJoint.CreateObjectsArray
                lConnectObjs.Add(lLeftStrutEndCleat)
                If Me.VRatColumnChangeHanding Then
                    lConnectObjs.Add(Me.m_RightEavesBeam)
                Else
                    lConnectObjs.Add(Me.m_LeftEavesBeam)
                End If
                lFixingBolt3.Connect(lConnectObjs, eAssembleLocation.eOnSiteAssembly)
                Dim lHoleParam As BoltHoleDefinition
                lHoleParam = ThisJoint.CreateBoltHoleParameter
                lHoleParam.HoleType = eHoleType.eSlottedHole
                lHoleParam.HoleSlotLength = 25
                lHoleParam.HoleTolerance = 2
                lHoleParam.HoleOffset = -2
                If lFixingBolt3.cs.XAxis.IsParallelTo(Me.m_SystemCS.ZAxis, 1) Then
                    lHoleParam.HoleDirection = eAxisDirection.eXAxisDir
                Else
                    lHoleParam.HoleDirection = eAxisDirection.eZAxisDir
                End If
                lFixingBolt3.ChangeHole(lLeftStrutEndCleat, lHoleParam)
            End If
            Me.m_ResultObjects.Add(lLeftStrutEndCleat)
            ' The bolt itself is added to the results at this end only, because it was created
            ' here rather than found.
            Me.m_ResultObjects.Add(lFixingBolt3)
        ElseIf Me.VRatColumnFixingMethod = "RailCleat3" AndAlso CheckRailFlange(lSideCS, lSecondMember, cleatRDEndPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 10, 3) Then
            lTempPoint.setFrom(cleatRDSecondPoint)
            lVector.setFrom(Me.m_SystemCS.ZAxis)
            lVector.Normalize()
            ' The rise and the 114-long span centred on the hit match the first-end RailCleat3
            ' cleat, e.g. 71.4 along Z, but here they are measured from the second hit.
            lVector.Multiply(Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 / 2 - 1.6 + strutData.CSRotation - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2))
            lTempPoint.Add(lVector)
            lVector.setFrom(Me.m_SystemCS.XAxis)
            lVector.Normalize()
            lVector.Multiply(-57)
            lTempPoint.Add(lVector)
            lPoint2.setFrom(lTempPoint)
            lVector.Normalize()
            lVector.Multiply(-114)
            lPoint2.Add(lVector)
            lIntCS.setFrom(lSideCS)
            lIntCS.RotateCSAroundX(Math.PI / 2)
            ' Both handings pass lTempPoint and then lPoint2 in this branch; only the role
            ' differs.
            If Me.VRatColumnChangeHanding Then
                lLeftStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.HoleType, Me.m_RightStrutEndCleatRole, lTempPoint, lPoint2, lIntCS)
            Else
                lLeftStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.HoleType, Me.m_LeftStrutEndCleatRole, lTempPoint, lPoint2, lIntCS)
            End If
            lLeftStrutEndCleat.refAxis = eProfRefAxis.eRefAxisY
            lLeftStrutEndCleat.Material = StrutEndCleatMaterial
            lLeftStrutEndCleat.Coating = StrutEndCleatCoating
            lLeftStrutEndCleat.Denotation = StrutEndCleatName
            lLeftStrutEndCleat.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then
                lLeftStrutEndCleat.ItemNumber = StrutEndCleatCommodity
            End If
            lFixingBolt4 = Nothing
            ' The paired search runs at index m_RailCount + 1. It falls back to lSecondMember when
            ' the left side has no rail at that index and leaves the right one out when the right
            ' side has none.
            lFixingBolt3 = GetNearestBolt(If(Me.m_RailCount + 1 < Me.NumberOfLeftRails, Me.m_LeftSideRails(Me.m_RailCount + 1), lSecondMember), strutData.HolesPitch_X / 2, Nothing, True, If(Me.m_RailCount + 1 < Me.NumberOfRightRails, Me.m_RightSideRails(Me.m_RailCount + 1), Nothing), lFixingBolt4)
            If Not lFixingBolt3 Is Nothing OrElse Not lFixingBolt4 Is Nothing Then
                Dim IsSlot As Boolean
                Dim IsCleat As Boolean
                Dim lCleatThickness As Double = 0
                ' The probe takes a unit step along +Y, and then lVector, now -2 along Y, is
                ' added. The net probe lies 1 along -Y from the second hit, whereas the first end
                ' probes 2 along +Y.
                lPoint.setFrom(cleatRDSecondPoint)
                lVector.setFrom(Me.m_SystemCS.YAxis)
                lVector.Normalize()
                lPoint.Add(lVector)
                lVector.Multiply(-2)
                lPoint.Add(lVector)

                ' CleatThickness follows the same resolution rule as the first end, and the cleat
                ' then moves along -Y by that amount.
                CleatThickness = Me.GetRailCleatThickness(If(lFixingBolt3, lFixingBolt4), lPoint, IsSlot, IsCleat, lCleatThickness)
                If Not IsSlot Then
                    If Not IsCleat Then
                        CleatThickness = 0
                    ElseIf lCleatThickness < 0.005 Then
                        If IsCSection Then
                            CleatThickness = strutData.PointRefFactor
                        Else
                            CleatThickness = Me.m_RailData.Thickness
                        End If
                    Else
                        CleatThickness = lCleatThickness
                    End If
                End If

                lVector.setFrom(Me.m_SystemCS.YAxis)
                lVector.Normalize()
                lVector.Multiply(-CleatThickness)
                lPoint.setFrom(lLeftStrutEndCleat.StartPoint)
                lPoint.Add(lVector)
                lLeftStrutEndCleat.StartPoint = lPoint
                lPoint.setFrom(lLeftStrutEndCleat.EndPoint)
                lPoint.Add(lVector)
                lLeftStrutEndCleat.EndPoint = lPoint
            End If
            ' Each bolt found at the second end gets the same slotted hole, with the
            ' CSRotation-dependent offset, in the second cleat as at the first end.
            If Not lFixingBolt3 Is Nothing Then
                lConnectObjs = ThisJoint.CreateObjectsArray
                lConnectObjs.Add(lLeftStrutEndCleat)
                lFixingBolt3.Connect(lConnectObjs, eAssembleLocation.eOnSiteAssembly)
                Dim lHoleParam As BoltHoleDefinition
                lHoleParam = ThisJoint.CreateBoltHoleParameter
                lHoleParam.HoleType = eHoleType.eSlottedHole
                lHoleParam.HoleSlotLength = 25
                lHoleParam.HoleTolerance = 2
                If strutData.CSRotation = 43 Then
                    lHoleParam.HoleOffset = 42 - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 - 1.6)
                Else
                    lHoleParam.HoleOffset = 53 - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 - 1.6)
                End If
                If lFixingBolt3.cs.XAxis.IsParallelTo(Me.m_SystemCS.ZAxis, 1) Then
                    lHoleParam.HoleDirection = eAxisDirection.eXAxisDir
                Else
                    lHoleParam.HoleDirection = eAxisDirection.eZAxisDir
                End If
                lFixingBolt3.ChangeHole(lLeftStrutEndCleat, lHoleParam)
            End If
            If Not lFixingBolt4 Is Nothing Then
                lConnectObjs = ThisJoint.CreateObjectsArray
                lConnectObjs.Add(lLeftStrutEndCleat)
                lFixingBolt4.Connect(lConnectObjs, eAssembleLocation.eOnSiteAssembly)
                Dim lHoleParam As BoltHoleDefinition
                lHoleParam = ThisJoint.CreateBoltHoleParameter
                lHoleParam.HoleType = eHoleType.eSlottedHole
                lHoleParam.HoleSlotLength = 25
                lHoleParam.HoleTolerance = 2
                If strutData.CSRotation = 43 Then
                    lHoleParam.HoleOffset = 42 - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 - 1.6)
                Else
                    lHoleParam.HoleOffset = 53 - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2 - 1.6)
                End If
                If lFixingBolt4.cs.XAxis.IsParallelTo(Me.m_SystemCS.ZAxis, 1) Then
                    lHoleParam.HoleDirection = eAxisDirection.eXAxisDir
                Else
                    lHoleParam.HoleDirection = eAxisDirection.eZAxisDir
                End If
                lFixingBolt4.ChangeHole(lLeftStrutEndCleat, lHoleParam)
            End If
            Me.m_ResultObjects.Add(lLeftStrutEndCleat)
        Else
            ' The plain second cleat is laid out exactly like the first-end plain cleat, starting
            ' from cleatRDEndPoint. It is then projected onto the plane through the second hit,
            ' normal to side Y, so it keeps the first-end X and Z but lies at the second member.
            lTempPoint.setFrom(cleatRDEndPoint)
            lVector.setFrom(Me.m_SystemCS.XAxis)
            lVector.Normalize()
            lVector.Multiply(-strutData.Cleat.Offset * lInvertion)
            lTempPoint.Add(lVector)
            lVector.setFrom(Me.m_SystemCS.ZAxis)
            lVector.Normalize()
            lVector.Multiply(strutData.Cleat.Lenght / 2)
            lTempPoint.Add(lVector)
            lPoint2.setFrom(lTempPoint)
            lVector.Normalize()
            lVector.Multiply(-strutData.Cleat.Lenght)
            lPoint2.Add(lVector)
            lVector.setFrom(lSideCS.ZAxis)
            lVector.Normalize()
            lVector.Multiply(strutData.CSRotation - (Me.m_RailData.Height - Me.m_RailData.GaugeLine1 - Me.m_RailData.GaugeLine2))
            lTempPoint.Add(lVector)
            lPoint2.Add(lVector)
            lProjectionPlane.CreateFromPointAndNormal(cleatRDSecondPoint, lSideCS.YAxis)
            lTempPoint.orthoProject(lProjectionPlane)
            lPoint2.orthoProject(lProjectionPlane)
            lIntCS.setFrom(lSideCS)
            ' A half turn about side Z and then a -π/2 turn about side X orient the second plain
            ' cleat.
            lIntCS.RotateCSAroundZ(Math.PI)
            lIntCS.RotateCSAroundX(Math.PI / -2)
            If Me.VRatColumnChangeHanding Then
                lLeftStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, Me.m_RightStrutEndCleatRole, lTempPoint, lPoint2, lIntCS)
            Else
                lLeftStrutEndCleat = ThisJoint.CreateStraightBeam(strutData.Cleat.ClassName, strutData.Cleat.SectionName, Me.m_LeftStrutEndCleatRole, lPoint2, lTempPoint, lIntCS)
            End If
            lLeftStrutEndCleat.refAxis = eProfRefAxis.eRefAxisY
            lLeftStrutEndCleat.Material = StrutEndCleatMaterial
            lLeftStrutEndCleat.Coating = StrutEndCleatCoating
            lLeftStrutEndCleat.Denotation = StrutEndCleatName
            lLeftStrutEndCleat.Note = StrutEndCleatOthers
            If StrutEndCleatCommodity <> "" Then
                lLeftStrutEndCleat.ItemNumber = StrutEndCleatCommodity
            End If
            lIntCS.setFrom(lSideCS)
            lIntCS.RotateCSAroundX(Math.PI / 2)
            lIntCS.Origin = cleatRDSecondPoint
            If Not CheckRailFlange(lSideCS, lSecondMember, cleatRDEndPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                lIntCS.RotateCSAroundY(Math.PI)
            End If

            ' The cache is read and written at m_RailCount + 1 for this end. On a miss, the search
            ' runs on lSecondMember near the second hit.
            If Not Me.m_StrutFixingBolts(Me.m_RailCount + 1) Is Nothing Then
                lFixingBolt3 = Me.m_StrutFixingBolts(Me.m_RailCount + 1)
            Else
                lFixingBolt3 = Me.GetNearestBolt(lSecondMember, strutData.HolesPitch_X / 2, cleatRDSecondPoint, False, Nothing, Nothing)
            End If

            If Not lFixingBolt3 Is Nothing Then
                Dim IsSlot As Boolean
                Dim IsCleat As Boolean
                Dim lCleatThickness As Double = 0
                lPoint.setFrom(cleatRDSecondPoint)
                lVector.setFrom(Me.m_SystemCS.YAxis)
                lVector.Normalize()
                lPoint.Add(lVector)
                lVector.Multiply(-2)
                lPoint.Add(lVector)

                ' The same thickness rule applies, and the cleat then moves along -Y by
                ' CleatThickness.
                CleatThickness = Me.GetRailCleatThickness(lFixingBolt3, lPoint, IsSlot, IsCleat, lCleatThickness)
                If Not IsSlot Then
                    If Not IsCleat Then
                        CleatThickness = 0
                    ElseIf lCleatThickness < 0.005 Then
                        If IsCSection Then
                            CleatThickness = strutData.PointRefFactor
                        Else
                            CleatThickness = Me.m_RailData.Thickness
                        End If
                    Else
                        CleatThickness = lCleatThickness
                    End If
                End If

                lVector.setFrom(Me.m_SystemCS.YAxis)
                lVector.Normalize()
                lVector.Multiply(-CleatThickness)
                lPoint.setFrom(lLeftStrutEndCleat.StartPoint)
                lPoint.Add(lVector)
                lLeftStrutEndCleat.StartPoint = lPoint
                lPoint.setFrom(lLeftStrutEndCleat.EndPoint)
                lPoint.Add(lVector)
                lLeftStrutEndCleat.EndPoint = lPoint

                lConnectObjs = ThisJoint.CreateObjectsArray
                lConnectObjs.Add(lLeftStrutEndCleat)
                lFixingBolt3.Connect(lConnectObjs, eAssembleLocation.eOnSiteAssembly)
                ' Caching the bolt at m_RailCount + 1 lets the strut at the next rail index reuse
                ' it for its first end.
                Me.m_StrutFixingBolts(Me.m_RailCount + 1) = lFixingBolt3
                Dim lHoleParam As BoltHoleDefinition = ThisJoint.CreateBoltHoleParameter
                lHoleParam.HoleType = eHoleType.eSlottedHole
                lHoleParam.HoleSlotLength = 25
                lHoleParam.HoleTolerance = 2
                If lFixingBolt3.cs.XAxis.IsParallelTo(Me.m_SystemCS.ZAxis, 1) Then
                    lHoleParam.HoleDirection = eAxisDirection.eXAxisDir
                Else
                    lHoleParam.HoleDirection = eAxisDirection.eZAxisDir
                End If
                lFixingBolt3.ChangeHole(lLeftStrutEndCleat, lHoleParam)
            End If
            Me.m_ResultObjects.Add(lLeftStrutEndCleat)
        End If

        'GET CLEAT PROFILE OFFSET
        Dim lCleatOffset As Double = lRightStrutEndCleat.getProfType.getGeometricalData(eProfCommonData.eWebThickness)

        'SET POINTS AND CS
        lTempPoint.setFrom(cleatRDEndPoint)
        lVector.setFrom(lSideCS.XAxis)
        lVector.Normalize()
        lVector.Multiply((-strutData.Cleat.Offset + lCleatOffset) * lInvertion)
        lTempPoint.Add(lVector)

        lVector.setFrom(lSideCS.ZAxis)
        lVector.Normalize()
        ' Adding GaugeLine2/2 cancels the earlier drop of the hit points, so the strut line sits
        ' CSRotation above the first hit, e.g. 43.
        lVector.Multiply(strutData.CSRotation + Me.m_RailData.GaugeLine2 / 2)
        lTempPoint.Add(lVector)

        lPoint.setFrom(cleatRDSecondPoint)
        ' Projecting onto the plane through the second hit, normal to side Y, makes the strut run
        ' straight along side Y from the first end to the second member.
        lProjectionPlane.CreateFromPointAndNormal(lPoint, lSideCS.YAxis)
        lPoint2.setFrom(lTempPoint)
        lPoint2.orthoProject(lProjectionPlane)

        lIntCS.setFrom(lSideCS)
        lIntCS.RotateCSAroundZ(Math.PI / 2)

        Dim lClassRole As Role

        ' A Wide face builds the strut under the PJR role "#4" with PJR attributes; any other face
        ' uses the HCS role "#5" with HCS attributes. In both cases the strut is a main part in
        ' LotOrPhase.
        If Me.VRatColumnFixingFace = "Wide" Then
            Me.m_PJRRole = ConstructionHelpers.ConstructRole(Me.PJRRoleName & "#4" & Me.m_RailCount, eClassType.eStraightBeamObject, False)
            RoofAntiSagBase1.EnableBeamAttributes(Me.m_PJRRole)
            lClassRole = Me.m_PJRRole
        Else
            Me.m_HCSRole = ConstructionHelpers.ConstructRole(Me.HCSRoleName & "#5" & Me.m_RailCount, eClassType.eStraightBeamObject, False)
            RoofAntiSagBase1.EnableBeamAttributes(Me.m_HCSRole)
            lClassRole = Me.m_HCSRole
        End If
        Dim lStrut As StraightBeam
        ' With changed handing the strut starts at the second end. The shortening code below
        ' therefore comes in two branches that swap eStartPoint and eEndPoint.
        If Me.VRatColumnChangeHanding Then
            lStrut = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, lClassRole, lPoint2, lTempPoint, lIntCS)
        Else
            lStrut = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, lClassRole, lTempPoint, lPoint2, lIntCS)
        End If
        lStrut.refAxis = eProfRefAxis.eRefAxisX

        'ASSIGN PARTWISE ATTRIBUTES
        If Me.VRatColumnFixingFace = "Wide" Then
            lStrut.Material = Me.PJRMaterial
            lStrut.Coating = Me.PJRCoating
            lStrut.Denotation = Me.PJRName
            lStrut.Note = Me.PJROthers
            If Me.PJRCommodity <> "" Then
                lStrut.ItemNumber = Me.PJRCommodity
            End If
            lStrut.Assembly = Me.LotOrPhase
            lStrut.IsMainPart = True
            lStrut.MainPartPrefix = Me.PJRPrefix
        Else
            lStrut.Material = Me.HCSMaterial
            lStrut.Coating = Me.HCSCoating
            lStrut.Denotation = Me.HCSName
            lStrut.Note = Me.HCSOthers
            If Me.HCSCommodity <> "" Then
                lStrut.ItemNumber = Me.HCSCommodity
            End If
            lStrut.Assembly = Me.LotOrPhase
            lStrut.IsMainPart = True
            lStrut.MainPartPrefix = Me.HCSPrefix
        End If
        Me.m_ResultObjects.Add(lStrut)

        ' The first-end cut length is strutData.Offset + RailCleatThickness when CheckRailFlange
        ' passes on the first member. Otherwise it is EndGap + RailCleatThickness, and that strut
        ' end is also pulled back along -Y by the first member's rail thickness from
        ' GetRailThickness.
        Dim lPossibleShorteningLenght As Double
        Dim lSecondShorteningLength As Double
        Dim lShortening As BeamShortening
        If Me.VRatColumnChangeHanding Then
            If CheckRailFlange(lSideCS, lFirstMember, cleatRDSecondPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                lPossibleShorteningLenght = strutData.Offset + RailCleatThickness
            Else
                lPossibleShorteningLenght = strutData.EndGap + RailCleatThickness
                lPoint.setFrom(lStrut.EndPoint)
                lVector.setFrom(lSideCS.YAxis)
                lVector.Multiply(-SideAntiSagBase2.GetRailThickness(lFirstMember, Me.m_ManufacturerName))
                lPoint.Add(lVector)
                lStrut.EndPoint = lPoint
            End If
            ' An eaves strut cuts its second end by strutData.Offset alone. Otherwise the second
            ' end uses Offset + CleatThickness, or EndGap + CleatThickness with that end pushed
            ' along +Y by the second member's rail thickness.
            If IsEavesStrut Then
                lSecondShorteningLength = strutData.Offset
            ElseIf CheckRailFlange(lSideCS, lSecondMember, cleatRDEndPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                lSecondShorteningLength = strutData.Offset + CleatThickness
            Else
                lSecondShorteningLength = strutData.EndGap + CleatThickness
                lPoint.setFrom(lStrut.StartPoint)
                lVector.setFrom(lSideCS.YAxis)
                lVector.Multiply(SideAntiSagBase2.GetRailThickness(lSecondMember, Me.m_ManufacturerName))
                lPoint.Add(lVector)
                lStrut.StartPoint = lPoint
            End If
            ' The first cut plane lies lPossibleShorteningLenght along +Y from lTempPoint, normal
            ' to side Y. For example, EndGap 10 and RailCleatThickness 3 put it 13 along. With
            ' changed handing it trims the end point, because lTempPoint became the strut's end
            ' point.
            lPoint.setFrom(lTempPoint)
            lVector.setFrom(lSideCS.YAxis)
            lVector.Normalize()
            lVector.Multiply(lPossibleShorteningLenght)
            lPoint.Add(lVector)
            lProjectionPlane.CreateFromPointAndNormal(lPoint, lSideCS.YAxis)
            lShortening = lStrut.addBeamShortening(eBeamEnd.eEndPoint, lProjectionPlane)
            Me.m_ResultObjects.Add(lShortening)
            If BreakProjectionPlane Then
                lPoint.setFrom(lBreakProjectionPoint)
            Else
                lPoint.setFrom(lPoint2)
                ' lVector still carries the side Y direction from the first cut. The second plane
                ' sits lSecondShorteningLength back from lPoint2 along -Y. For example, Offset 10 and
                ' CleatThickness 3 put it 13 back.
                lVector.Normalize()
                lVector.Multiply(-lSecondShorteningLength)
                lPoint.Add(lVector)
            End If
            lProjectionPlane.CreateFromPointAndNormal(lPoint, lSideCS.YAxis)
            lShortening = lStrut.addBeamShortening(eBeamEnd.eStartPoint, lProjectionPlane)
            Me.m_ResultObjects.Add(lShortening)
        Else
            ' The same rules as in the changed-handing branch apply, with the first member now at
            ' the strut's start point.
            If CheckRailFlange(lSideCS, lFirstMember, cleatRDSecondPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                lPossibleShorteningLenght = strutData.Offset + RailCleatThickness
            Else
                lPossibleShorteningLenght = strutData.EndGap + RailCleatThickness
                lPoint.setFrom(lStrut.StartPoint)
                lVector.setFrom(lSideCS.YAxis)
                lVector.Multiply(-SideAntiSagBase2.GetRailThickness(lFirstMember, Me.m_ManufacturerName))
                lPoint.Add(lVector)
                lStrut.StartPoint = lPoint
            End If
            If IsEavesStrut Then
                lSecondShorteningLength = strutData.Offset
            ElseIf CheckRailFlange(lSideCS, lSecondMember, cleatRDEndPoint, Me.m_RailData.Height - (Me.m_RailData.GaugeLine2 / 2 + Me.m_RailData.GaugeLine1) - 5, 3) Then
                lSecondShorteningLength = strutData.Offset + CleatThickness
            Else
                lSecondShorteningLength = strutData.EndGap + CleatThickness
                lPoint.setFrom(lStrut.EndPoint)
                lVector.setFrom(lSideCS.YAxis)
                lVector.Multiply(SideAntiSagBase2.GetRailThickness(lSecondMember, Me.m_ManufacturerName))
                lPoint.Add(lVector)
                lStrut.EndPoint = lPoint
            End If
            lPoint.setFrom(lTempPoint)
            lVector.setFrom(lSideCS.YAxis)
            lVector.Normalize()
            lVector.Multiply(lPossibleShorteningLenght)
            lPoint.Add(lVector)
            lProjectionPlane.CreateFromPointAndNormal(lPoint, lSideCS.YAxis)
            ' Here the first cut trims the start point and the second cut, below, trims the end
            ' point.
            lShortening = lStrut.addBeamShortening(eBeamEnd.eStartPoint, lProjectionPlane)
            Me.m_ResultObjects.Add(lShortening)
            If BreakProjectionPlane Then
                lPoint.setFrom(lBreakProjectionPoint)
            Else
                lPoint.setFrom(lPoint2)
                lVector.Normalize()
                lVector.Multiply(-lSecondShorteningLength)
                lPoint.Add(lVector)
            End If
            lProjectionPlane.CreateFromPointAndNormal(lPoint, lSideCS.YAxis)
            lShortening = lStrut.addBeamShortening(eBeamEnd.eEndPoint, lProjectionPlane)
            Me.m_ResultObjects.Add(lShortening)
        End If

        'CREATE STRUT-CLEAT WELD      
        lPoint = GeometryHelpers.RelativePoint(lRightStrutEndCleat.StartPoint, lRightStrutEndCleat.EndPoint, 0.5)
        lVector.setFrom(Me.m_SystemCS.YAxis)
        lVector.Normalize()
        lVector.Multiply(lRightStrutEndCleat.getProfType.getGeometricalData(eProfCommonData.eWidth))
        lPoint.Add(lVector)
        Dim lWeldPoint As Point3d = New Point3dClass
        lWeldPoint.setFrom(lPoint)

        ' One weld joins the first cleat, the strut and the second cleat, and is assembled in the
        ' shop, whereas the bolts are assembled on site.
        Dim lWeldObjs As AstObjectsArr = ThisJoint.CreateObjectsArray
        lWeldObjs.Add(lRightStrutEndCleat)
        lWeldObjs.Add(lStrut)
        lWeldObjs.Add(lLeftStrutEndCleat)

        lIntCS.setFrom(lSideCS)
        lIntCS.Origin = lWeldPoint

        Dim lWeld As Weld = ThisJoint.CreateWeld(m_WeldsRole, UpperWeldType, UpperWeldSize, lWeldPoint, lIntCS)
        lWeld.AssemblyLocation = eAssembleLocation.eInShopAssembly
        ' The primary seam takes the Upper weld settings and the secondary seam the Lower ones.
        ' Both seams are given LowerWeldDistanceFromUpper.
        lWeld.ChangeSeamType(eWeldSeam.ePrimaryWeld, UpperWeldType, UpperWeldSurfaceShape, UpperWeldPreparation, UpperWeldSize, LowerWeldDistanceFromUpper)
        lWeld.ChangeSeamType(eWeldSeam.eSecondaryWeld, LowerWeldType, LowerWeldSurfaceShape, LowerWeldPreparation, LowerWeldSize, LowerWeldDistanceFromUpper)
        lWeld.ChangeWeldInfos(WeldSingleLength, WeldContinuous, WeldText)
        lWeld.Connect(lWeldObjs, eAssembleLocation.eInShopAssembly)
        ' The weld is the last object added to m_ResultObjects for this strut.
        Me.m_ResultObjects.Add(lWeld)
    End Sub
#End Region

End Class
