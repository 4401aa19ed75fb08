' Finds bolts and measures rail flanges for a column connection, working in the frame held in
' m_SystemCS. GetNearestBolt scans the objects connected to a beam for bolts whose normal is
' parallel to that frame's Y axis. It picks one by its local x offset from a target distance and
' can also pick a second bolt from another beam. CheckRailFlange and GetFlangeWidth cast axes
' along Y into a beam and compare the points where the casts meet it. CheckRailFlange returns
' False on a missed cast, while GetFlangeWidth throws CancelRuleException.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports DSCODBCCOMLib
Imports Microsoft.VisualBasic.MyServices

Partial Public Class TalvedexVRatColumn
    Inherits VCRAtColumnBase1

#Region "Nearest Bolt and Rail Flange"

    ''' <summary>
    ''' Returns the first matching bolt, or Nothing, with a tolerance of 1 on every test. In eaves
    ''' mode a bolt matches when its x is near 0 and its two midpoints are 2*AtDistance apart, or
    ''' when its |x| is within 1 of AtDistance and it has two midpoints. When handed it needs x near
    ''' +AtDistance, and otherwise x near -AtDistance. For example, with AtDistance 60 and no
    ''' handing, a bolt at x -60.4 matches and one at +60 does not.
    ''' </summary>
    Private Function GetNearestBolt(ByVal tbeam As StraightBeam, ByVal AtDistance As Double, Optional ByVal refPoint As Point3d = Nothing, Optional ByVal ForEavesBeam As Boolean = False, Optional ByVal sbeam As StraightBeam = Nothing, Optional ByRef RetBolt2 As Bolt = Nothing) As Bolt
        GetNearestBolt = Nothing
        Dim bolt_ As Bolt = Nothing
        Dim pt As New Point3d
        Dim result As AstObjectsArr

        result = tbeam.GetConnectedObjects

        Dim cs As New CS3d()
        cs.SetFrom(m_SystemCS)
        ' With refPoint given, x offsets are measured from refPoint instead of the frame's own
        ' origin.
        If Not refPoint Is Nothing Then cs.Origin = refPoint
        Dim csRefNew As New CS3d()
        Dim aObj As IAstObject

        For Each aObj In result
            If aObj.IsKindOf(eClassType.AST_BOLTONBEAM) OrElse aObj.IsKindOf(eClassType.AST_BOLTSARRAY) OrElse aObj.IsKindOf(eClassType.AST_BOLT) Then
                bolt_ = aObj
                pt = bolt_.cs.Origin

                If bolt_.Normal.IsParallelTo(cs.YAxis) Then
                    ' Moving the origin into the local frame makes pt.x the offset along the
                    ' frame's X axis, which is what every test below compares.
                    pt.TransformBy(cs.Matrix3d.Inverse)

                    'Check for eaves beam
                    If ForEavesBeam Then
                        If Math.Abs(pt.x) < 1 AndAlso bolt_.MidPoints.Count = 2 Then
                            ' A bolt centred on the reference with holes at plus and minus 50 has
                            ' midpoints 100 apart, so with AtDistance 50 the difference is 0 and
                            ' it matches.
                            If Math.Abs(bolt_.MidPoints.Item(0).DistanceTo(bolt_.MidPoints.Item(1)) - 2 * AtDistance) < 1 Then
                                GetNearestBolt = bolt_
                                Exit For
                            End If
                        ElseIf Math.Abs(Math.Abs(pt.x) - AtDistance) < 1 AndAlso bolt_.MidPoints.Count = 2 Then
                            GetNearestBolt = bolt_
                            Exit For
                        End If
                    ElseIf Me.VRatColumnChangeHanding Then
                        If Math.Abs(pt.x - AtDistance) < 1 Then
                            GetNearestBolt = bolt_
                            Exit For
                        End If
                    Else
                        If Math.Abs(pt.x + AtDistance) < 1 Then
                            GetNearestBolt = bolt_
                            Exit For
                        End If
                    End If
                End If
            End If
        Next

        'Second bolt 
        If Not sbeam Is Nothing Then
            ' Only eaves searches look for a second bolt; RetBolt2 is left untouched when nothing
            ' on sbeam matches.
            If ForEavesBeam Then
                result = sbeam.GetConnectedObjects

                For Each aObj In result
                    If aObj.IsKindOf(eClassType.AST_BOLTONBEAM) OrElse aObj.IsKindOf(eClassType.AST_BOLTSARRAY) OrElse aObj.IsKindOf(eClassType.AST_BOLT) Then
                        bolt_ = aObj
                        pt = bolt_.cs.Origin

                        If bolt_.Normal.IsParallelTo(cs.YAxis) Then
                            pt.TransformBy(cs.Matrix3d.Inverse)

                            If Math.Abs(Math.Abs(pt.x) - AtDistance) < 1 Then
                                If bolt_.MidPoints.Count = 2 Then
                                    If GetNearestBolt IsNot Nothing Then
                                        ' A bolt connected to both beams could be found again, so
                                        ' the first result is skipped to keep RetBolt2 distinct
                                        ' from it.
                                        If GetNearestBolt.Id = bolt_.Id Then
                                            Continue For
                                        Else
                                            RetBolt2 = bolt_
                                        End If
                                    Else
                                        RetBolt2 = bolt_
                                    End If
                                    ' The loop stops at the first accepted bolt, even when that
                                    ' bolt lacks the side test used for the first one.
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        Return GetNearestBolt
    End Function


    ''' <summary>
    ''' True when the casts along Y, at refPoint and at a point dist further along Z, both meet the
    ''' rail and their distances differ by less than EPS. For example, 50 and 52 pass with the default of 3.
    ''' </summary>
    Private Function CheckRailFlange(ByVal thisCS As CS3d, ByVal thisRail As StraightBeam, ByVal refPoint As Point3d, ByVal dist As Double, Optional ByVal EPS As Double = 3) As Boolean
        Dim DistInit As Double
        Dim DistShifted As Double

        Dim intersectionPoint As New Point3d
        Dim tempAxis As Axis
        Dim ptemp2 As New Point3d
        Dim tvect As New Vector3d


        tempAxis = New Axis(thisCS.YAxis, refPoint)
        ' A cast that misses the rail finds no face there, so there is no matching face.
        If Not tempAxis.IntersectWithBeam(thisRail, intersectionPoint) Then Return False

        DistInit = refPoint.DistanceTo(intersectionPoint)

        ptemp2.SetFrom(refPoint)
        tvect.SetFrom(thisCS.ZAxis)
        ' Normalizing first makes the shift exactly dist, whatever the length of the Z axis.
        tvect.Normalize()
        tvect.Multiply(dist)
        ptemp2.Add(tvect)

        tempAxis = New Axis(thisCS.YAxis, ptemp2)
        If Not tempAxis.IntersectWithBeam(thisRail, intersectionPoint) Then Return False

        DistShifted = ptemp2.DistanceTo(intersectionPoint)

        If Math.Abs(DistInit - DistShifted) < EPS Then
            CheckRailFlange = True
            Return True
        Else
            CheckRailFlange = False
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the span of CRmember along the system Y axis through BtmRefPoint. It finds the first
    ''' face hit along +Y, then casts back along -Y from 999 units past that hit to reach the
    ''' opposite face. The result is correct only when the member is less than 999 units deep along
    ''' Y. A missed cast throws CancelRuleException.
    ''' </summary>
    Private Function GetFlangeWidth(ByVal CRmember As StraightBeam, ByVal BtmRefPoint As Point3d) As Double
        Dim axis_ As New Axis
        Dim lpt As New Point3d
        Dim tvec As New Vector3d
        Dim internalPnt As New Point3d
        Dim lSucess As Boolean

        axis_.Direction.SetFrom(m_SystemCS.YAxis)
        axis_.Origin.SetFrom(BtmRefPoint)
        lSucess = axis_.IntersectWithBeam(CRmember, lpt)
        If Not lSucess Then
            Throw New CancelRuleException()
        End If
        internalPnt.SetFrom(lpt)

        tvec.SetFrom(m_SystemCS.YAxis)
        tvec.Normalize()
        tvec.Multiply(999)

        lpt.Add(tvec)
        tvec.Multiply(-1)

        axis_.Direction.SetFrom(tvec)
        axis_.Origin.SetFrom(lpt)

        lSucess = axis_.IntersectWithBeam(CRmember, lpt)
        If Not lSucess Then
            Throw New CancelRuleException()
        End If

        ' Both hits are taken into the system frame so that subtracting y measures only the offset
        ' along its Y axis. For example, faces at y 10 and y 22 give 12.
        internalPnt.TransformBy(m_SystemCS.Matrix3d.Inverse)
        lpt.TransformBy(m_SystemCS.Matrix3d.Inverse)

        GetFlangeWidth = lpt.y - internalPnt.y

    End Function


#End Region

End Class 'class end
