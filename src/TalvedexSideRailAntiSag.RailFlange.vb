' Measures rail flange geometry by casting axes at a beam body and comparing the hit points. One
' helper finds a flange width: it casts from a reference point along the system Y axis, then casts
' back from 999 units beyond, and takes the Y difference of the two hits. The other checks whether
' the gap to the rail face stays the same when the start point is shifted along the local Z axis.
Option Strict Off
Option Explicit On

Imports ASBaseLibrary
Imports DSCGEOMCOMLib
Imports DSCPROFILESACCESSCOMLib
Imports AstSTEELAUTOMATIONLib

Partial Public Class TalvedexSideRailAntiSag
    Inherits SideAntiSagBase2
    Implements _TalvedexSideRailAntiSag

#Region "Rule Context Methods"

#Region "Private Helper Methods"

    ''' <summary>
    ''' Throws CancelRuleException if either cast misses, so a failed measurement cancels the rule
    ''' instead of returning a width.
    ''' </summary>
    Private Function GetFlangeWidth(CRmember As StraightBeam, BtmRefPoint As Point3d) As Double
        Dim ax As New Axis
        ax.Direction.setFrom(SystemCS.YAxis)
        ax.Origin.setFrom(BtmRefPoint)
        Dim p As New Point3d
        If Not ax.IntersectWithBeam(CRmember, p, eBodyContext.kNormal, True, False) Then Throw New CancelRuleException
        Dim p0 As New Point3d
        p0.setFrom(p)
        Dim Y As New Vector3d
        Y.setFrom(SystemCS.YAxis)
        Y.Normalize()
        ' When the flange is narrower than 999 along Y, the second cast starts past the far face,
        ' so its first hit is that opposite face.
        Y.Multiply(999)

        p.Add(Y)

        Y.Multiply(-1)
        ax.Direction.setFrom(Y)
        ax.Origin.setFrom(p)

        If Not ax.IntersectWithBeam(CRmember, p, eBodyContext.kNormal, True, False) Then Throw New CancelRuleException

        ' Both hits are moved into system coordinates so the width is a plain difference of y
        ' values; hits at y 100 and 160 give 60.
        p0.TransformBy(SystemCS.Matrix3d.Inverse)
        p.TransformBy(SystemCS.Matrix3d.Inverse)
        Return p.y - p0.y
    End Function

    Private Function CheckRailFlange(ByVal thisCS As CS3d, ByVal thisRail As StraightBeam, ByVal refPoint As Point3d, ByVal dist As Double, Optional ByVal EPS As Double = 3.0#) As Boolean
        Dim facePoint As New Point3d
        Dim distance As Double
        Dim Z As New Vector3d
        Dim facePoint0 As New Point3d
        Dim ax As Axis
        ax = New Axis(thisCS.YAxis, refPoint)
        ' A cast that misses the rail finds no face there, so there is no matching face.
        If Not ax.IntersectWithBeam(thisRail, facePoint, eBodyContext.kNormal, True, False) Then Return False

        Dim distance0 As Double = refPoint.DistanceTo(facePoint)
        facePoint0.setFrom(refPoint)
        Z.setFrom(thisCS.ZAxis)
        Z.Normalize()
        Z.Multiply(dist)
        facePoint0.Add(Z)
        ax = New Axis(thisCS.YAxis, facePoint0)
        If Not ax.IntersectWithBeam(thisRail, facePoint, eBodyContext.kNormal, True, False) Then Return False
        distance = facePoint0.DistanceTo(facePoint)
        ' Gaps of 12 and 14 differ by 2, which is under the default EPS of 3, so the faces count
        ' as matching.
        If (Math.Abs(distance0 - distance) < EPS) Then
            CheckRailFlange = True
        Else
            CheckRailFlange = False
        End If
    End Function

#End Region

#End Region
End Class
