' Builds one cold-rolled strut between two side rails, or between the top rail and the eaves beam,
' and fixes each end of it to the supporting column with a rectangular fin plate, a bolt group and
' a weld. The system CS is first shifted along X to the strut line. Rays cast along its Y axis
' then find the two members, and the strut endpoints come from those hits. After the strut is
' created, each end is shortened by a crank value, an optional square notch is cut, and the fin
' plate at that end is sized from where a ray along the plate direction meets m_SupportingColumn.
' Every created object is appended to m_ResultObjects. m_RailCount picks the rails and is built
' into the role names. Any failed intersection throws CancelRuleException, so no partial strut is
' built past that point.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Partial Public Class TalvedexVRatColumn
    Inherits VCRAtColumnBase1

#Region "Class Methods"

    ''' <summary>
    ''' Create a fin plate strut
    ''' </summary>
    ''' <param name="settingOut">The setting out of the last rail</param>
    ''' <param name="strutData">The struct's data to be created</param>
    ''' <param name="IsEavesStrut"></param>
    Private Sub CreateFinPlateStrut(ByVal settingOut As Double, ByVal strutData As ColdRolledStrut,
                              Optional ByVal IsEavesStrut As Boolean = False)

        'Eaves beam
        Dim EavesBeam As StraightBeam
        ' Handing decides which side's eaves beam, rail array and rail count are used; everything
        ' below reads only these locals.
        Dim SideRails As AstObjectsArr
        Dim SideRailNumber As Integer
        If VRatColumnChangeHanding Then
            ' Rh Handing
            EavesBeam = m_RightEavesBeam
            SideRails = m_RightSideRails
            SideRailNumber = NumberOfRightRails
        Else
            ' Lh Handing
            EavesBeam = m_LeftEavesBeam
            SideRails = m_LeftSideRails
            SideRailNumber = NumberOfLeftRails
        End If

        ' The offset is 32 for the "Narrow" face and 70 for any other value, and its sign flips
        ' for right handing. With settingOut 500, Narrow and left handing, the CS origin moves 468
        ' along X; with right handing it moves 532.
        Dim FixingFaceConstant As Double
        If VRatColumnFixingFace = "Narrow" Then
            FixingFaceConstant = 32
        Else
            FixingFaceConstant = 70
        End If

        If VRatColumnChangeHanding Then
            FixingFaceConstant = FixingFaceConstant * -1
        End If


        'A1. System CS
        Dim SystemCS As CS3d = New CS3dClass
        ' SystemCS is a new CS3d set from m_SystemCS, and all later origin shifts and rotations
        ' are applied to this local object.
        SystemCS.setFrom(m_SystemCS)

        'translate the system cs x axis
        Dim vector3d As Vector3d = New Vector3dClass()
        Dim point3d As Point3d = New Point3dClass()

        ' The X axis is normalised before scaling, so the shift is exactly settingOut -
        ' FixingFaceConstant in model units.
        vector3d.setFrom(SystemCS.XAxis)
        vector3d.Normalize()
        vector3d.Multiply(settingOut - FixingFaceConstant)
        point3d.setFrom(SystemCS.Origin)
        point3d.Add(vector3d)
        SystemCS.Origin = point3d

        '2. Intersection of eaves/rail
        Dim firstMember As StraightBeam
        Dim secondMember As StraightBeam
        ' The indexes treat SideRails as zero-based, with the last rail at SideRailNumber - 1. An
        ' ordinary strut therefore needs m_RailCount + 1 to stay below SideRailNumber.
        If IsEavesStrut Then
            firstMember = SideRails.Item((SideRailNumber - 1))
            secondMember = EavesBeam
        Else
            firstMember = SideRails.Item(m_RailCount)
            secondMember = SideRails.Item(m_RailCount + 1)
        End If

        'For Xref checking - 
        Dim ipntA1 As Point3d = New Point3dClass
        Dim ipntA2 As Point3d = New Point3dClass
        ' The seed point lies far out along local +Y at height GaugeLine1 + GaugeLine2 - Height/2.
        ' For example, gauges of 50 and 70 with a height of 170 give z = 35. It is then moved into
        ' global coordinates.
        ipntA1.Create(0, +999999, (m_RailData.GaugeLine1 + m_RailData.GaugeLine2 - m_RailData.Height / 2))
        ipntA1.TransformBy(SystemCS.Matrix3d)
        ' Check actual intersection
        Dim axisY As New Axis(SystemCS.YAxis, ipntA1)
        Dim intpnt As Point3d = New Point3dClass

        ' A ray along the system Y axis through the seed must hit the body of the first member. If
        ' it misses, the rule is cancelled before any object is created.
        If axisY.IntersectWithBeam(firstMember, intpnt, eBodyContext.eBody) = False Then
            Throw New CancelRuleException
        End If
        ipntA1.setFrom(intpnt)

        ' 2nd Strut intersection
        Dim axis2 As New Axis(SystemCS.YAxis, ipntA1)
        ' The second ray starts at the hit on the first member, so ipntA2 is the point on the
        ' second member in line with it along Y.
        If axis2.IntersectWithBeam(secondMember, intpnt, eBodyContext.eBody) = False Then
            Throw New CancelRuleException
        End If
        ipntA2.setFrom(intpnt)

        'points translation
        vector3d.setFrom(SystemCS.ZAxis)
        vector3d.Normalize()
        vector3d.Multiply(m_RailData.GaugeLine2 / -2)

        ipntA1.Add(vector3d)
        ipntA2.Add(vector3d)

        'Strut start B/C Points 
        Dim ipntB1 As Point3d = New Point3dClass
        Dim ipntB2 As Point3d = New Point3dClass
        Dim csSTRB As CS3d = New CS3dClass

        ipntB1.setFrom(ipntA1)
        vector3d.setFrom(SystemCS.ZAxis)
        vector3d.Normalize()
        ' ipntB1 is raised from ipntA1 by Height - GaugeLine1 - GaugeLine2/2. With a height of 200
        ' and gauges of 40 and 60, that is 200 - 40 - 30 = 130.
        vector3d.Multiply(m_RailData.GaugeLine2 / -2 - m_RailData.GaugeLine1 + m_RailData.Height)

        ipntB1.Add(vector3d)

        Dim plane3d As plane = New planeClass()
        ' Projecting B1 onto the plane through A2 with normal Y gives B2. B2 has B1's X and Z, so
        ' the strut runs parallel to the system Y axis.
        plane3d.CreateFromPointAndNormal(ipntA2, SystemCS.YAxis)
        ipntB2.setFrom(ipntB1)
        ipntB2.orthoProject(plane3d)

        '4. Create Strut
        csSTRB.setFrom(SystemCS)
        ' The strut CS is the system CS turned a quarter turn about Z.
        csSTRB.RotateCSAroundZ(Math.PI / 2)

        'create strut
        Dim columnStruts As StraightBeam

        'Strut Role
        Dim StructRole As Role
        ' Only "Wide" takes the PJR role and properties; any other face value falls to the HCS
        ' branch. The role field is overwritten on every call, and its name carries m_RailCount,
        ' e.g. "#4" followed by 3 for rail 3.
        If VRatColumnFixingFace = "Wide" Then
            m_PJRRole = ConstructionHelpers.ConstructRole(PJRRoleName & "#4" & CStr(m_RailCount), eClassType.cltStraightBeam)
            RoofAntiSagBase1.EnableBeamAttributes(m_PJRRole)
            StructRole = m_PJRRole
        Else
            m_HCSRole = ConstructionHelpers.ConstructRole(HCSRoleName & "#5" & CStr(m_RailCount), eClassType.cltStraightBeam)
            RoofAntiSagBase1.EnableBeamAttributes(m_HCSRole)
            StructRole = m_HCSRole
        End If

        If VRatColumnChangeHanding Then
            ' Right handing builds the strut from ipntB2 to ipntB1. So the firstMember end is
            ' EndPoint here and StartPoint in the left branch, and every "Right" crank, trim and
            ' fin plate below follows that swap.
            columnStruts = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, StructRole, ipntB2, ipntB1, csSTRB)
        Else
            columnStruts = ThisJoint.CreateStraightBeam(strutData.ClassName, strutData.SectionName, StructRole, ipntB1, ipntB2, csSTRB)
        End If
        columnStruts.refAxis = eProfRefAxis.eUpperFlge
        If VRatColumnFixingFace = "Wide" Then
            columnStruts.Material = PJRMaterial
            columnStruts.Coating = PJRCoating
            columnStruts.Denotation = PJRName
            columnStruts.Note = PJROthers
            If PJRCommodity <> "" Then
                columnStruts.ItemNumber = PJRCommodity
            End If
            columnStruts.Assembly = LotOrPhase
            columnStruts.IsMainPart = True 'this is a special assignment
            columnStruts.MainPartPrefix = PJRPrefix
        Else
            columnStruts.Material = HCSMaterial
            columnStruts.Coating = HCSCoating
            columnStruts.Denotation = HCSName
            columnStruts.Note = HCSOthers
            If HCSCommodity <> "" Then
                columnStruts.ItemNumber = HCSCommodity
            End If
            columnStruts.Assembly = LotOrPhase
            columnStruts.IsMainPart = True 'this is a special assignment
            columnStruts.MainPartPrefix = HCSPrefix
        End If
        ' The strut is registered before any trims, notches, plates or bolts that reference it are
        ' added.
        m_ResultObjects.Add(columnStruts)

        ' Crank of Strut
        Dim StrutCrankRight As Double = 0
        Dim StrutCrankLeft As Double = 0
        Dim RailWebThickness As Double
        Dim trimTo As BeamShortening
        Dim arcRadius As Double = 25
        Dim rotationAngle As Double
        Dim polyGonPointArr As Point3dArray = New Point3dArrayClass
        Dim tmpPoint3d1 As Point3d = New Point3dClass
        Dim tmpPoint3d2 As Point3d = New Point3dClass
        Dim tmpPoint3d3 As Point3d = New Point3dClass
        Dim tmpPoint3d4 As Point3d = New Point3dClass
        ' One notch role is shared by every notch cut in this call.
        Dim notchRole As Role = ConstructionHelpers.ConstructRole("Not_Visible", eClassType.cltBeamMultiContourNotch)
        Dim notchSymmetrical As BeamMultiContourNotch
        Dim notchPolygon As AugPolygon3d

        ' When CheckRailFlange returns True for the firstMember side, the crank is only
        ' VRatColumnGap. Otherwise it is the flange width, plus the web thickness, plus the gap.
        ' For example, 50 + 2 + 10 gives a crank of 62. In that case the strut end is also pulled
        ' back by the web thickness.
        If VRatColumnChangeHanding Then
            If CheckRailFlange(SystemCS, firstMember, ipntA2, m_RailData.Height - (m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1) - 5, 3) = True Then
                StrutCrankRight = VRatColumnGap
            Else
                ' Rail A Web Thickness
                RailWebThickness = SideAntiSagBase2.GetRailThickness(firstMember, m_ManufacturerName)

                ' Rail A Web point
                tmpPoint3d1.setFrom(ipntB1)
                vector3d.setFrom(SystemCS.YAxis)
                vector3d.Normalize()
                ' The probe point for GetFlangeWidth sits 999 back along -Y from B1 and 5 below it
                ' in Z.
                vector3d.Multiply(-999)
                tmpPoint3d1.Add(vector3d)

                ' point level with strut
                vector3d.setFrom(SystemCS.ZAxis)
                vector3d.Normalize()
                vector3d.Multiply(-5)
                tmpPoint3d1.Add(vector3d)

                StrutCrankRight = GetFlangeWidth(firstMember, tmpPoint3d1) + RailWebThickness + VRatColumnGap

                'reset startpoint
                tmpPoint3d1.setFrom(columnStruts.EndPoint)
                vector3d.setFrom(SystemCS.YAxis)
                vector3d.Multiply(-RailWebThickness)
                tmpPoint3d1.Add(vector3d)
                columnStruts.EndPoint = tmpPoint3d1
            End If

            ' An eaves strut never checks its eaves end; that end gets only the gap.
            If IsEavesStrut Then
                StrutCrankLeft = VRatColumnGap
            Else
                If CheckRailFlange(SystemCS, secondMember, ipntA1, m_RailData.Height - (m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1) - 5, 3) = True Then
                    StrutCrankLeft = VRatColumnGap
                Else
                    ' Rail B Web Thickness
                    RailWebThickness = SideAntiSagBase2.GetRailThickness(secondMember, m_ManufacturerName)

                    ' Rail B Web point
                    tmpPoint3d1.setFrom(ipntB1)
                    vector3d.setFrom(SystemCS.ZAxis)
                    vector3d.Normalize()
                    vector3d.Multiply(-5)
                    tmpPoint3d1.Add(vector3d)

                    StrutCrankLeft = GetFlangeWidth(secondMember, tmpPoint3d1) + RailWebThickness + VRatColumnGap

                    'reset startpoint
                    tmpPoint3d1.setFrom(columnStruts.StartPoint)
                    vector3d.setFrom(SystemCS.YAxis)
                    vector3d.Multiply(RailWebThickness)
                    tmpPoint3d1.Add(vector3d)
                    columnStruts.StartPoint = tmpPoint3d1
                End If
            End If

            ' 1st EndPoint
            tmpPoint3d1.setFrom(columnStruts.EndPoint)
            vector3d.setFrom(SystemCS.YAxis)
            vector3d.Normalize()
            vector3d.Multiply(StrutCrankRight)
            tmpPoint3d1.Add(vector3d)

            'creating plane
            plane3d.CreateFromPointAndNormal(tmpPoint3d1, SystemCS.YAxis)
            trimTo = columnStruts.addBeamShortening(eBeamEnd.eEndPoint, plane3d)
            m_ResultObjects.Add(trimTo)

            ' 2nd StartPoint
            tmpPoint3d1.setFrom(columnStruts.StartPoint)
            vector3d.setFrom(SystemCS.YAxis)
            vector3d.Normalize()
            vector3d.Multiply(-StrutCrankLeft)
            tmpPoint3d1.Add(vector3d)

            'creating plane
            plane3d.CreateFromPointAndNormal(tmpPoint3d1, SystemCS.YAxis)
            trimTo = columnStruts.addBeamShortening(eBeamEnd.eStartPoint, plane3d)
            m_ResultObjects.Add(trimTo)

            ' Notch for CS exist
            If IsCSection = False AndAlso VRatColumnFixingFace = "Narrow" Then
                ' NOTCH / SQUARE
                Dim notchDepthRight As Double
                Dim notchOffsetRight As Double
                ' The square notch is cut only when CheckRailFlange, at height -(GaugeLine2/2 +
                ' GaugeLine1 - 5), returns False for that member.
                If CheckRailFlange(SystemCS, firstMember, ipntA2, -(m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1 - 5), 3) = False Then
                    ' Notch
                    notchOffsetRight = strutData.Offset
                    notchDepthRight = strutData.CSRotation
                    csSTRB.setFrom(SystemCS)
                    ' The notch CS is the system CS turned a quarter turn about Y, placed on the
                    ' strut end and moved one profile width along its own X. The rectangle is
                    ' drawn back from that edge.
                    csSTRB.RotateCSAroundY(Math.PI / 2)
                    csSTRB.Origin = columnStruts.EndPoint
                    csSTRB.TranslateCS(ConstructionHelpers.ConstructVector3d(columnStruts.getProfType.getGeometricalData(eProfCommonData.eProfWidth), 0, 0))
                    ' The closed rectangle runs (0,0), (-depth,0), (-depth,offset), (0,offset) and
                    ' back to the first point. A depth of 20 and an offset of 15 give a 20 by 15
                    ' notch.
                    polyGonPointArr = New Point3dArrayClass
                    tmpPoint3d1.Create(0, 0, 0)
                    tmpPoint3d1.TransformBy(csSTRB.Matrix3d)
                    polyGonPointArr.Add(tmpPoint3d1)
                    tmpPoint3d2.Create(-notchDepthRight, 0, 0)
                    tmpPoint3d2.TransformBy(csSTRB.Matrix3d)
                    polyGonPointArr.Add(tmpPoint3d2)
                    tmpPoint3d3.Create(-notchDepthRight, notchOffsetRight, 0)
                    tmpPoint3d3.TransformBy(csSTRB.Matrix3d)
                    polyGonPointArr.Add(tmpPoint3d3)
                    tmpPoint3d4.Create(0, notchOffsetRight, 0)
                    tmpPoint3d4.TransformBy(csSTRB.Matrix3d)
                    polyGonPointArr.Add(tmpPoint3d4)
                    polyGonPointArr.Add(tmpPoint3d1)
                    notchPolygon = New AugPolygon3dClass
                    notchPolygon.AppendVertices(polyGonPointArr)
                    notchSymmetrical = columnStruts.addBeamMultiContourNotch(notchRole, eBeamEnd.eEndPoint, notchPolygon)
                    m_ResultObjects.Add(notchSymmetrical)
                End If

                Dim notchDepthLeft As Double
                Dim notchOffsetLeft As Double
                ' The notch at the other end uses -offset in Y, so its rectangle opens toward the
                ' strut instead of past its end.
                If CheckRailFlange(SystemCS, secondMember, ipntA1, -(m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1 - 5), 3) = False Then
                    ' Notch
                    notchOffsetLeft = strutData.Offset
                    notchDepthLeft = strutData.CSRotation
                    csSTRB.setFrom(SystemCS)
                    csSTRB.RotateCSAroundY(Math.PI / 2)
                    csSTRB.Origin = columnStruts.StartPoint
                    csSTRB.TranslateCS(ConstructionHelpers.ConstructVector3d(columnStruts.getProfType.getGeometricalData(eProfCommonData.eProfWidth), 0, 0))
                    polyGonPointArr = New Point3dArrayClass
                    tmpPoint3d1.Create(0, 0, 0)
                    tmpPoint3d1.TransformBy(csSTRB.Matrix3d)
                    polyGonPointArr.Add(tmpPoint3d1)
                    tmpPoint3d2.Create(-notchDepthLeft, 0, 0)
                    tmpPoint3d2.TransformBy(csSTRB.Matrix3d)
                    polyGonPointArr.Add(tmpPoint3d2)
                    tmpPoint3d3.Create(-notchDepthLeft, -notchOffsetLeft, 0)
                    tmpPoint3d3.TransformBy(csSTRB.Matrix3d)
                    polyGonPointArr.Add(tmpPoint3d3)
                    tmpPoint3d4.Create(0, -notchOffsetLeft, 0)
                    tmpPoint3d4.TransformBy(csSTRB.Matrix3d)
                    polyGonPointArr.Add(tmpPoint3d4)
                    polyGonPointArr.Add(tmpPoint3d1)
                    notchPolygon = New AugPolygon3dClass
                    notchPolygon.AppendVertices(polyGonPointArr)
                    notchSymmetrical = columnStruts.addBeamMultiContourNotch(notchRole, eBeamEnd.eStartPoint, notchPolygon)
                    m_ResultObjects.Add(notchSymmetrical)
                End If
            End If

        Else
            ' Left handing repeats the crank and trim logic with StartPoint and EndPoint swapped.
            ' Here the firstMember end is StartPoint and the secondMember end is EndPoint.
            If CheckRailFlange(SystemCS, firstMember, ipntA2, m_RailData.Height - (m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1) - 5, 3) = True Then
                StrutCrankRight = VRatColumnGap
            Else
                ' Rail A Web Thickness
                RailWebThickness = SideAntiSagBase2.GetRailThickness(firstMember, m_ManufacturerName)

                ' Rail A Web point
                tmpPoint3d1.setFrom(ipntB1)
                vector3d.setFrom(SystemCS.YAxis)
                vector3d.Normalize()
                vector3d.Multiply(-999)
                tmpPoint3d1.Add(vector3d)

                ' point level with strut
                vector3d.setFrom(SystemCS.ZAxis)
                vector3d.Normalize()
                vector3d.Multiply(-5)
                tmpPoint3d1.Add(vector3d)

                ' This uses the same crank formula as the right-handed branch, so a flange of 50,
                ' a web of 2 and a gap of 10 again give 62.
                StrutCrankRight = GetFlangeWidth(firstMember, tmpPoint3d1) + RailWebThickness + VRatColumnGap

                'reset startpoint
                tmpPoint3d1.setFrom(columnStruts.StartPoint)
                vector3d.setFrom(SystemCS.YAxis)
                vector3d.Multiply(-RailWebThickness)
                tmpPoint3d1.Add(vector3d)
                columnStruts.StartPoint = tmpPoint3d1
            End If

            If IsEavesStrut Then
                StrutCrankLeft = VRatColumnGap
            Else
                If CheckRailFlange(SystemCS, secondMember, ipntA1, m_RailData.Height - (m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1) - 5, 3) = True Then
                    StrutCrankLeft = VRatColumnGap
                Else
                    ' Rail B Web Thickness
                    RailWebThickness = SideAntiSagBase2.GetRailThickness(secondMember, m_ManufacturerName)

                    ' Rail B Web point
                    tmpPoint3d1.setFrom(ipntB1)
                    vector3d.setFrom(SystemCS.ZAxis)
                    vector3d.Normalize()
                    vector3d.Multiply(-5)
                    tmpPoint3d1.Add(vector3d)

                    StrutCrankLeft = GetFlangeWidth(secondMember, tmpPoint3d1) + RailWebThickness + VRatColumnGap

                    'reset endpoint
                    tmpPoint3d1.setFrom(columnStruts.EndPoint)
                    vector3d.setFrom(SystemCS.YAxis)
                    vector3d.Multiply(RailWebThickness)
                    tmpPoint3d1.Add(vector3d)
                    columnStruts.EndPoint = tmpPoint3d1
                End If
            End If

            ' 1st StartPoint
            tmpPoint3d1.setFrom(columnStruts.StartPoint)
            vector3d.setFrom(SystemCS.YAxis)
            vector3d.Normalize()
            vector3d.Multiply(StrutCrankRight)
            tmpPoint3d1.Add(vector3d)

            'creating plane
            plane3d.CreateFromPointAndNormal(tmpPoint3d1, SystemCS.YAxis)
            trimTo = columnStruts.addBeamShortening(eBeamEnd.eStartPoint, plane3d)
            m_ResultObjects.Add(trimTo)

            ' 2nd EndPoint
            tmpPoint3d1.setFrom(columnStruts.EndPoint)
            vector3d.setFrom(SystemCS.YAxis)
            vector3d.Normalize()
            vector3d.Multiply(-StrutCrankLeft)
            tmpPoint3d1.Add(vector3d)

            'creating plane
            plane3d.CreateFromPointAndNormal(tmpPoint3d1, SystemCS.YAxis)
            trimTo = columnStruts.addBeamShortening(eBeamEnd.eEndPoint, plane3d)
            m_ResultObjects.Add(trimTo)

            ' Notch for CS exist
            If IsCSection = False Then
                ' Notches are cut only for a non-C section on the "Narrow" face, matching the
                ' right-handed branch.
                If VRatColumnFixingFace = "Narrow" Then
                    ' NOTCH / SQUARE
                    Dim notchDepth1 As Double
                    Dim notchOffset1 As Double
                    If CheckRailFlange(SystemCS, firstMember, ipntA2, -(m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1 - 5), 3) = False Then
                        ' Notch
                        notchOffset1 = strutData.Offset
                        notchDepth1 = strutData.CSRotation
                        csSTRB.setFrom(SystemCS)
                        csSTRB.RotateCSAroundY(Math.PI / 2)
                        csSTRB.Origin = columnStruts.StartPoint
                        csSTRB.TranslateCS(ConstructionHelpers.ConstructVector3d(columnStruts.getProfType.getGeometricalData(eProfCommonData.eProfWidth), 0, 0))
                        polyGonPointArr = New Point3dArrayClass
                        tmpPoint3d1.Create(0, 0, 0)
                        tmpPoint3d1.TransformBy(csSTRB.Matrix3d)
                        polyGonPointArr.Add(tmpPoint3d1)
                        tmpPoint3d2.Create(-notchDepth1, 0, 0)
                        tmpPoint3d2.TransformBy(csSTRB.Matrix3d)
                        polyGonPointArr.Add(tmpPoint3d2)
                        ' The rectangle at StartPoint extends in +offset, and the one at EndPoint
                        ' uses -offset.
                        tmpPoint3d3.Create(-notchDepth1, notchOffset1, 0)
                        tmpPoint3d3.TransformBy(csSTRB.Matrix3d)
                        polyGonPointArr.Add(tmpPoint3d3)
                        tmpPoint3d4.Create(0, notchOffset1, 0)
                        tmpPoint3d4.TransformBy(csSTRB.Matrix3d)
                        polyGonPointArr.Add(tmpPoint3d4)
                        polyGonPointArr.Add(tmpPoint3d1)
                        notchPolygon = New AugPolygon3dClass
                        notchPolygon.AppendVertices(polyGonPointArr)
                        notchSymmetrical = columnStruts.addBeamMultiContourNotch(notchRole, eBeamEnd.eStartPoint, notchPolygon)
                        m_ResultObjects.Add(notchSymmetrical)
                    End If

                    Dim notchDepth2 As Double
                    Dim notchOffset2 As Double
                    If CheckRailFlange(SystemCS, secondMember, ipntA1, -(m_RailData.GaugeLine2 / 2 + m_RailData.GaugeLine1 - 5), 3) = False Then
                        ' Notch
                        notchOffset2 = strutData.Offset
                        notchDepth2 = strutData.CSRotation
                        csSTRB.setFrom(SystemCS)
                        csSTRB.RotateCSAroundY(Math.PI / 2)
                        csSTRB.Origin = columnStruts.EndPoint
                        csSTRB.TranslateCS(ConstructionHelpers.ConstructVector3d(columnStruts.getProfType.getGeometricalData(eProfCommonData.eProfWidth), 0, 0))
                        polyGonPointArr = New Point3dArrayClass
                        tmpPoint3d1.Create(0, 0, 0)
                        tmpPoint3d1.TransformBy(csSTRB.Matrix3d)
                        polyGonPointArr.Add(tmpPoint3d1)
                        tmpPoint3d2.Create(-notchDepth2, 0, 0)
                        tmpPoint3d2.TransformBy(csSTRB.Matrix3d)
                        polyGonPointArr.Add(tmpPoint3d2)
                        tmpPoint3d3.Create(-notchDepth2, -notchOffset2, 0)
                        tmpPoint3d3.TransformBy(csSTRB.Matrix3d)
                        polyGonPointArr.Add(tmpPoint3d3)
                        tmpPoint3d4.Create(0, -notchOffset2, 0)
                        tmpPoint3d4.TransformBy(csSTRB.Matrix3d)
                        polyGonPointArr.Add(tmpPoint3d4)
                        polyGonPointArr.Add(tmpPoint3d1)
                        notchPolygon = New AugPolygon3dClass
                        notchPolygon.AppendVertices(polyGonPointArr)
                        notchSymmetrical = columnStruts.addBeamMultiContourNotch(notchRole, eBeamEnd.eEndPoint, notchPolygon)
                        m_ResultObjects.Add(notchSymmetrical)
                    End If
                End If
            End If
        End If

        'End setback of column strut
        csSTRB.setFrom(SystemCS)
        ' Both branches apply the same quarter turn about Y; handing only chooses which strut end
        ' starts the firstMember-side fin plate.
        If VRatColumnChangeHanding = True Then
            tmpPoint3d1.setFrom(columnStruts.EndPoint)
            csSTRB.RotateCSAroundY(Math.PI / 2)
        Else
            tmpPoint3d1.setFrom(columnStruts.StartPoint)
            csSTRB.RotateCSAroundY(Math.PI / 2)
        End If

        ' Translation
        vector3d.setFrom(SystemCS.YAxis)
        vector3d.Normalize()
        ' The bolt point sits the crank plus VRatColumnEndDistance in from the firstMember end.
        ' The other side applies the same distance in -Y.
        vector3d.Multiply(StrutCrankRight + VRatColumnEndDistance)
        tmpPoint3d1.Add(vector3d)

        ' The point also moves along the rotated X by the profile width minus 28 and 43 for
        ' "Narrow", or minus 30 twice otherwise. A width of 170 gives 99 or 110.
        vector3d.setFrom(csSTRB.XAxis)
        vector3d.Normalize()
        If VRatColumnFixingFace = "Narrow" Then
            vector3d.Multiply(columnStruts.getProfType.getGeometricalData(eProfCommonData.eProfWidth) - 28 - 43)
        Else
            vector3d.Multiply(columnStruts.getProfType.getGeometricalData(eProfCommonData.eProfWidth) - 30 - 30)
        End If
        tmpPoint3d1.Add(vector3d)

        'set cs's origin
        csSTRB.Origin = tmpPoint3d1

        ' tmpPoint3d keeps this bolt point so the CS origin can be put back on it after the plate
        ' is placed at the column.
        Dim tmpPoint3d As Point3d = New Point3dClass
        tmpPoint3d.setFrom(tmpPoint3d1)
        ' The ray reuses axis2, whose own intersection is finished. It now points along the
        ' rotated X from the bolt point and must reach m_SupportingColumn, or the rule is
        ' cancelled.
        Dim tmpAxis As Axis = axis2
        tmpAxis.Direction.setFrom(csSTRB.XAxis)
        tmpAxis.Origin.setFrom(tmpPoint3d1)
        If Not tmpAxis.IntersectWithBeam(m_SupportingColumn, intpnt, eBodyContext.eBody, True, False) Then
            Throw New CancelRuleException(" Fin plate is not intersecting the supporting column. ")
        End If
        Dim finPlatePosition As Point3d = New Point3dClass 'Fin Plate position at secondary column
        finPlatePosition.setFrom(intpnt)
        ' The hit point becomes local to the bolt CS, so intpnt.x is the distance from the bolt
        ' point to the column along the plate direction.
        intpnt.TransformBy(csSTRB.Matrix3d.Inverse)

        'Fin plate's lenght
        Dim FinPlateLenght As Double
        If VRatColumnFixingFace = "Narrow" Then
            ' The plate length is that distance plus 28 (Narrow) or 30 (Wide) plus
            ' VRatColumnPlateEndDistance. For example, 150 + 28 + 40 gives 218.
            FinPlateLenght = intpnt.x + 28 + VRatColumnPlateEndDistance
        Else
            FinPlateLenght = intpnt.x + 30 + VRatColumnPlateEndDistance
        End If
        ' The plate CS sits at the column hit and moves back half the length along X. Left handing
        ' also drops it by one plate thickness in Z.
        csSTRB.Origin = finPlatePosition
        If VRatColumnChangeHanding Then
            csSTRB.TranslateCS(ConstructionHelpers.ConstructVector3d(-FinPlateLenght / 2, 0, 0))
        Else
            csSTRB.TranslateCS(ConstructionHelpers.ConstructVector3d(-FinPlateLenght / 2, 0, -VRatColumnPlateThickness))
        End If
        ' The role name ends in "#8" plus m_RailCount, e.g. "#83" for rail 3.
        m_FinPlateRole = ConstructionHelpers.ConstructRole(FinPlateRoleName & "#8" & CStr(m_RailCount), eClassType.cltPlate)
        Dim FinPlate As Plate = ThisJoint.CreatePlateRectangular(m_FinPlateRole, FinPlateLenght, VRatColumnPlateWidth, VRatColumnPlateThickness, csSTRB)
        FinPlate.Material = FinPlateMaterial
        FinPlate.Coating = FinPlateCoating
        FinPlate.Denotation = FinPlateName
        FinPlate.Note = FinPlateOthers
        If FinPlateCommodity <> "" Then
            FinPlate.ItemNumber = FinPlateCommodity
        End If
        FinPlate.Assembly = LotOrPhase
        m_ResultObjects.Add(FinPlate)
        ' The origin returns to the bolt point so the bolt group is placed there, not at the
        ' column face.
        csSTRB.Origin = tmpPoint3d

        'Rotate CS
        If VRatColumnChangeHanding = True Then
            ' Right handing flips the bolt CS half a turn about X before the bolts are placed.
            csSTRB.RotateCSAroundX(Math.PI)
        End If

        ' Create bolts
        Dim boltsInfinit As Bolt
        ' The Narrow pattern passes 56 and strutData.BoltDiameter. The Wide pattern passes 60 and
        ' a fixed 16 in the same positions.
        If VRatColumnFixingFace = "Narrow" Then
            boltsInfinit = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 56,
                                           0, 2, 1, strutData.BoltDiameter, csSTRB)
        Else
            boltsInfinit = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 60,
                                               0, 2, 1, 16, csSTRB)
        End If

        boltsInfinit.AssemblyLocation = eAssembleLocation.eShop
        boltsInfinit.BoltSet = BoltsAssembly
        boltsInfinit.SetHoleTolerance(2, True)

        ' The bolt group joins only the strut and this fin plate, as a shop connection.
        Dim objGA As AstObjectsArr = ThisJoint.CreateObjectsArray
        objGA.Add(columnStruts)
        objGA.Add(FinPlate)
        boltsInfinit.Connect(objGA, eAssembleLocation.eShop)
        m_ResultObjects.Add(boltsInfinit)

        ' Upper Weld
        ' Assembly Parts for weld
        Dim currentWelpart As AstObjectsArr = ThisJoint.CreateObjectsArray
        Dim upperWeld As Weld

        currentWelpart.Add(FinPlate)
        currentWelpart.Add(m_SupportingColumn)
        ' set cs for upper welds
        csSTRB.setFrom(SystemCS)
        csSTRB.Origin = finPlatePosition

        upperWeld = ThisJoint.CreateWeld(m_WeldsRole, CType(UpperWeldType, eWeldType), UpperWeldSize, finPlatePosition, csSTRB)
        upperWeld.AssemblyLocation = eAssembleLocation.eShop
        ' The top seam takes the upper weld settings and the bottom seam takes the lower ones.
        ' Both use FinPlateWeldSize and the plate thickness, with the stored settings cast to the
        ' weld enums.
        upperWeld.ChangeSeamType(eWeldSeam.eTopSeam, CType(UpperWeldType, eWeldType), CType(UpperWeldSurfaceShape, eWeldSurface), CType(UpperWeldPreparation, eWeldSeamExecType), FinPlateWeldSize, VRatColumnPlateThickness)
        upperWeld.ChangeSeamType(eWeldSeam.eBottomSeam, CType(LowerWeldType, eWeldType), CType(LowerWeldSurfaceShape, eWeldSurface), CType(LowerWeldPreparation, eWeldSeamExecType), FinPlateWeldSize, VRatColumnPlateThickness)
        upperWeld.ChangeWeldInfos(FinPlateWeldSingleLength, FinPlateWeldContinuous, FinPlateWeldText)

        'Connect the welds
        upperWeld.Connect(currentWelpart, eAssembleLocation.eShop)
        m_ResultObjects.Add(upperWeld)

        '''''''' OTHER SIDE 
        csSTRB.setFrom(SystemCS)
        ' The second plate starts from the opposite strut end, with the same quarter turn about Y.
        If VRatColumnChangeHanding = True Then
            tmpPoint3d1.setFrom(columnStruts.StartPoint)
            csSTRB.RotateCSAroundY(Math.PI / 2)
        Else
            tmpPoint3d1.setFrom(columnStruts.EndPoint)
            csSTRB.RotateCSAroundY(Math.PI / 2)
        End If

        ' Translation
        vector3d.setFrom(SystemCS.YAxis)
        vector3d.Normalize()
        ' The offset mirrors the first side: StrutCrankLeft plus VRatColumnEndDistance is applied
        ' in -Y. A crank of 10 with an end distance of 35 moves the point 45 that way.
        vector3d.Multiply(StrutCrankLeft + VRatColumnEndDistance)
        vector3d.Multiply(-1)
        tmpPoint3d1.Add(vector3d)

        vector3d.setFrom(csSTRB.XAxis)
        vector3d.Normalize()
        ' The same width-based shift along the rotated X as the first plate keeps both bolt groups
        ' in line.
        If VRatColumnFixingFace = "Narrow" Then
            vector3d.Multiply(columnStruts.getProfType.getGeometricalData(eProfCommonData.eProfWidth) - 28 - 43)
        Else
            vector3d.Multiply(columnStruts.getProfType.getGeometricalData(eProfCommonData.eProfWidth) - 30 - 30)
        End If


        tmpPoint3d1.Add(vector3d)

        'set cs's origin
        csSTRB.Origin = tmpPoint3d1

        tmpPoint3d.setFrom(tmpPoint3d1)

        'reset the axis
        tmpAxis.Direction.setFrom(csSTRB.XAxis)
        tmpAxis.Origin.setFrom(tmpPoint3d1)

        If Not tmpAxis.IntersectWithBeam(m_SupportingColumn, intpnt, eBodyContext.eBody, True, False) Then
            Throw New CancelRuleException(" Fin plate is not intersecting the supporting column. ")
        End If

        ' finPlatePosition is reused for this side's column hit, and the plate length is found the
        ' same way.
        finPlatePosition.setFrom(intpnt)
        intpnt.TransformBy(csSTRB.Matrix3d.Inverse)

        'Fin plate's lenght
        If VRatColumnFixingFace = "Narrow" Then
            FinPlateLenght = intpnt.x + 28 + VRatColumnPlateEndDistance
        Else
            FinPlateLenght = intpnt.x + 30 + VRatColumnPlateEndDistance
        End If

        csSTRB.Origin = finPlatePosition
        If VRatColumnChangeHanding Then
            csSTRB.TranslateCS(ConstructionHelpers.ConstructVector3d(-FinPlateLenght / 2, 0, 0))
        Else
            csSTRB.TranslateCS(ConstructionHelpers.ConstructVector3d(-FinPlateLenght / 2, 0, -VRatColumnPlateThickness))
        End If

        'Finplate's role
        m_FinPlateRole = ConstructionHelpers.ConstructRole(FinPlateRoleName & "#8" & CStr(m_RailCount) & CStr(m_RailCount), eClassType.cltPlate)
        Dim FinPlateRight As Plate = ThisJoint.CreatePlateRectangular(m_FinPlateRole, FinPlateLenght, VRatColumnPlateWidth, VRatColumnPlateThickness, csSTRB)
        FinPlateRight.Material = FinPlateMaterial
        FinPlateRight.Coating = FinPlateCoating
        FinPlateRight.Denotation = FinPlateName
        FinPlateRight.Note = FinPlateOthers
        If FinPlateCommodity <> "" Then
            FinPlateRight.ItemNumber = FinPlateCommodity
        End If
        FinPlateRight.Assembly = LotOrPhase
        m_ResultObjects.Add(FinPlateRight)

        ' The origin returns to this side's bolt point, and right handing flips it about X, as on
        ' the first side.
        csSTRB.Origin = tmpPoint3d

        'Rotate CS
        If VRatColumnChangeHanding = True Then
            csSTRB.RotateCSAroundX(Math.PI)
        End If

        ' Create bolts
        Dim boltsInfinit1 As Bolt
        If VRatColumnFixingFace = "Narrow" Then
            boltsInfinit1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 56,
                                           0, 2, 1, strutData.BoltDiameter, csSTRB)
        Else
            boltsInfinit1 = ThisJoint.CreateBoltInfinitMid(m_BoltsRole, BoltsGrade, BoltsType, 60,
                                               0, 2, 1, 16, csSTRB)
        End If
        boltsInfinit1.AssemblyLocation = eAssembleLocation.eShop
        boltsInfinit1.BoltSet = BoltsAssembly
        boltsInfinit1.SetHoleTolerance(2, True)

        ' A new objects array is created so these bolts join only the strut and the second plate.
        objGA = ThisJoint.CreateObjectsArray
        objGA.Add(columnStruts)
        objGA.Add(FinPlateRight)
        boltsInfinit1.Connect(objGA, eAssembleLocation.eShop)
        m_ResultObjects.Add(boltsInfinit1)

        ' Upper Weld
        ' Assembly Parts for weld
        currentWelpart = ThisJoint.CreateObjectsArray
        Dim upperWeld1 As Weld

        currentWelpart.Add(FinPlateRight)
        currentWelpart.Add(m_SupportingColumn)
        ' set cs for upper welds
        csSTRB.setFrom(SystemCS)
        csSTRB.Origin = finPlatePosition

        ' The second weld repeats the first weld's seam types, size, length and text at this
        ' side's column hit point.
        upperWeld1 = ThisJoint.CreateWeld(m_WeldsRole, CType(UpperWeldType, eWeldType), UpperWeldSize, finPlatePosition, csSTRB)
        upperWeld1.AssemblyLocation = eAssembleLocation.eShop
        upperWeld1.ChangeSeamType(eWeldSeam.eTopSeam, CType(UpperWeldType, eWeldType), CType(UpperWeldSurfaceShape, eWeldSurface), CType(UpperWeldPreparation, eWeldSeamExecType), FinPlateWeldSize, VRatColumnPlateThickness)
        upperWeld1.ChangeSeamType(eWeldSeam.eBottomSeam, CType(LowerWeldType, eWeldType), CType(LowerWeldSurfaceShape, eWeldSurface), CType(LowerWeldPreparation, eWeldSeamExecType), FinPlateWeldSize, VRatColumnPlateThickness)
        upperWeld1.ChangeWeldInfos(FinPlateWeldSingleLength, FinPlateWeldContinuous, FinPlateWeldText)

        'Connect the welds
        upperWeld1.Connect(currentWelpart, eAssembleLocation.eShop)
        m_ResultObjects.Add(upperWeld1)
    End Sub
#End Region
End Class
