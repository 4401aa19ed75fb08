' Builds one diagonal brace as a straight beam running from an offset of BottomPoint to an offset
' of TopPoint, and tests its angle against the configured minimum and maximum. It then sets the
' brace's part properties and cuts both ends back with shortening planes. It bolts the start to
' the purlin at m_PurlinCount and puts a slotted hole in that purlin. In middle mode it also bolts
' the end to the next purlin and slots that purlin too. Every created object is added to
' ResultObjects, and the shared brace role is rebuilt on each call before the beam is created.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports Microsoft.VisualBasic.FileIO
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Public Class TalvedexRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1

#Region "Methods"

    ''' <summary>
    ''' Returns True unless the brace angle falls outside the allowed range. The brace is created
    ''' either way, so callers must check the result.
    ''' </summary>
    Private Function CreateSingleBrace(ByVal multiFactor As Double, ByVal settingOut As Double, ByVal BottomPoint As Point3d,
                                       ByVal TopPoint As Point3d, Optional ByVal IsMiddle As Boolean = False) As Boolean

        CreateSingleBrace = True
        Dim BracePitchV As New Vector3d
        Dim BraceCs As New CS3d
        BraceCs.setFrom(SystemCS)
        Dim ptInsert As New Point3d
        Dim ptEnd As New Point3d


        'TASK 116474: SO THE BRACING ROLE IN THE MODELS (VS THE IFC) SHOULD BE:
        'LE-PUR#9821 (where Punctured Channel is specified) and LE-PUR#9832 (where no Punctured Channel is specified)

        If multiFactor < 0.0 Then
            ' The role name is built by string concatenation. For example, with m_PurlinCount 3
            ' and m_RowCount 2, a negative multiFactor gives the suffix "#932" and any other value
            ' gives "#9322", because the row count is appended twice.
            m_DiagonalBraceStadardRole = ConstructionHelpers.ConstructRole(DiagonalBraceRoleName & "#9" & m_PurlinCount & m_RowCount,
                                         eClassType.eStraightBeamType, False)
            EnableBeamAttributes(m_DiagonalBraceStadardRole)
        Else
            m_DiagonalBraceStadardRole = ConstructionHelpers.ConstructRole(DiagonalBraceRoleName & "#9" & m_PurlinCount & m_RowCount & m_RowCount,
                                         eClassType.eStraightBeamType, False)
            EnableBeamAttributes(m_DiagonalBraceStadardRole)
        End If

        ' The start point is BottomPoint moved along the system X axis by HolesPitchX times
        ' multiFactor, so a negative factor moves it backwards.
        BracePitchV.setFrom(BraceCs.XAxis)
        BracePitchV.Normalize()
        BracePitchV.Multiply(m_DiagonalBrace.HolesPitchX * multiFactor)
        ptInsert.setFrom(BottomPoint)
        ptInsert.Add(BracePitchV)
        BracePitchV.Normalize()
        ptEnd.setFrom(TopPoint)
        ' For example, with settingOut 100 and HolesPitchX 40, a middle brace ends 60 along X from
        ' TopPoint and is raised by GaugeLine2 along Z. A non-middle brace ends 80 along X with no
        ' Z shift.
        If IsMiddle Then
            BracePitchV.Multiply(settingOut - m_DiagonalBrace.HolesPitchX)
            ptEnd.Add(BracePitchV)
            BracePitchV.setFrom(SystemCS.ZAxis)
            BracePitchV.Multiply(PurlinData.GaugeLine2)
            ptEnd.Add(BracePitchV)
        Else
            BracePitchV.Multiply(settingOut - m_DiagonalBrace.HolesPitchX / 2)
            ptEnd.Add(BracePitchV)
        End If

        Dim angle As Double = 0.0
        ' The angle is taken between the brace direction and the system X axis, converted to
        ' degrees, then folded into 0–90. For example, 114.6° becomes 65.4°, so a brace leaning
        ' either way is judged alike.
        BracePitchV = ptEnd.Subtract(ptInsert)
        angle = BracePitchV.GetAngle(SystemCS.XAxis)
        angle = (angle * 180) / Math.PI

        Dim ClassName As String = m_DiagonalBrace.ClassName
        Dim SectionName As String = m_DiagonalBrace.SectionName
        If angle > 90 Then
            angle = 180 - angle
        End If
        ' An out-of-range brace is still created, but with the substitute class and section names,
        ' and the function reports False.
        If angle < MinimumDiagonalBraceAngle OrElse angle > MaximumDiagonalBraceAngle Then
            CreateSingleBrace = False
            ClassName = "Talvedex Purlin Cleat"
            SectionName = "MET-Unavailable"


        End If

        Dim BraceCs1 As New CS3d
        BraceCs1.setFrom(BraceCs)
        Dim DiagonalBrace As AstSTEELAUTOMATIONLib.StraightBeam =
                       ThisJoint.CreateStraightBeam(ClassName,
                       SectionName, m_DiagonalBraceStadardRole, ptInsert, ptEnd, BraceCs1)

        DiagonalBrace.Material = DiagonalBraceMaterial
        DiagonalBrace.Coating = DiagonalBraceCoating
        DiagonalBrace.Denotation = DiagonalBraceName
        DiagonalBrace.Note = DiagonalBraceOthers
        ' ItemNumber is only set when a commodity value is given. Otherwise the beam keeps
        ' whatever number it already has.
        If Not DiagonalBraceCommodity = "" Then
            DiagonalBrace.ItemNumber = DiagonalBraceCommodity
        End If
        DiagonalBrace.IsMainPart = True
        DiagonalBrace.MainPartPrefix = DiagonalBracePrefix
        DiagonalBrace.Assembly = LotOrPhase

        ResultObjects.Add(DiagonalBrace)

        Dim BeamShortening As AstSTEELAUTOMATIONLib.BeamShortening
        Dim InsertionPlane As New DSCGEOMCOMLib.plane
        Dim ptPlane As New Point3d
        ' The start cut plane sits ShortenAtStart along the brace from ptInsert. Its normal points
        ' along the brace toward the end.
        BracePitchV.setFrom(ptEnd.Subtract(ptInsert))
        BracePitchV.Normalize()
        BracePitchV.Multiply(m_DiagonalBrace.ShortenAtStart)
        ptPlane.setFrom(ptInsert)
        ptPlane.Add(BracePitchV)
        InsertionPlane.CreateFromPointAndNormal(ptPlane, BracePitchV)
        BeamShortening = DiagonalBrace.addBeamShortening(eBeamEnd.eBeamStart, InsertionPlane)
        ResultObjects.Add(BeamShortening)
        ' The vector was scaled by ShortenAtStart, so it is normalized again before being reversed
        ' and scaled by ShortenAtEnd. This places the end plane back from ptEnd with its normal
        ' pointing toward the start.
        BracePitchV.Normalize()
        BracePitchV.Multiply(m_DiagonalBrace.ShortenAtEnd * -1)
        ptPlane.setFrom(ptEnd)
        ptPlane.Add(BracePitchV)
        InsertionPlane.CreateFromPointAndNormal(ptPlane, BracePitchV)
        Dim BeamShortening2 As AstSTEELAUTOMATIONLib.BeamShortening =
                       DiagonalBrace.addBeamShortening(eBeamEnd.eBeamStop, InsertionPlane)
        ResultObjects.Add(BeamShortening2)

        ' The bolt coordinate system starts at ptInsert and is turned a quarter turn about X, so
        ' the bolt axis crosses the brace.
        Dim BoltCS As CS3d = BraceCs1
        BoltCS.setFrom(BraceCs)
        BoltCS.Origin = ptInsert
        BoltCS.RotateCSAroundX(Math.PI / 2)
        Dim BrTopBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_DiagonalBraceBoltsRole,
                                                                   BoltGrade,
                                                                   BoltType, 0.0, 0.0,
                                                                   1.0, 1.0,
                                                                   m_DiagonalBrace.BoltsDiameter, BoltCS)
        BrTopBolt.AssemblyLocation = eAssembleLocation.eTOP
        BrTopBolt.BoltSet = BoltAssembly
        BrTopBolt.SetHoleTolerance(2, True)
        BrTopBolt.BindingLengthAddition = 6.0

        Dim BoltObjectsArray As AstSTEELAUTOMATIONLib.AstObjectsArr
        BoltObjectsArray = ThisJoint.CreateObjectsArray()
        BoltObjectsArray.Add(DiagonalBrace)
        ' The top bolt joins the brace to the purlin at index m_PurlinCount, which is the same
        ' purlin that gets the hole below.
        BoltObjectsArray.Add(Purlins.Item(m_PurlinCount))
        BrTopBolt.Connect(BoltObjectsArray, eAssembleLocation.eTOP)

        ResultObjects.Add(BrTopBolt)

        Dim PurHoleRole As AstSTEELAUTOMATIONLib.Role = ThisJoint.CreateRole("Hole#20")
        Dim tempPurlin As AstSTEELAUTOMATIONLib.StraightBeam = Purlins.Item(m_PurlinCount)
        BracePitchV.setFrom(SystemCS.ZAxis)
        BracePitchV.Normalize()
        ' The hole origin is ptInsert moved down by GaugeLine2 along the system Z axis. It reuses
        ' the rotated bolt coordinate system, and the slot is 2 wider than the bolt diameter.
        BracePitchV.Multiply(PurlinData.GaugeLine2 * -1)
        ptPlane.setFrom(ptInsert)
        ptPlane.Add(BracePitchV)
        BoltCS.Origin = ptPlane
        Dim HolePattern As AstSTEELAUTOMATIONLib.Hole = tempPurlin.CreateHolePattern(PurHoleRole, eHoleType.eSLOTTED,
                                               ePatternArranger.eRectangular, m_DiagonalBrace.BoltsDiameter + 2.0,
                                                eBeamEnd.eBeamStart, BoltCS)

        ' Zero spacing with a 1 by 1 arrangement gives a single hole.
        HolePattern.SetRectangularArrangerInfo(0.0, 0.0, 1, 1)
        ResultObjects.Add(HolePattern)

        ' Only a middle brace is fastened at its end: a second bolt, turned the opposite way,
        ' joins it to purlin m_PurlinCount + 1, which gets its own slotted hole set GaugeLine2
        ' below ptEnd.
        If IsMiddle Then
            BoltCS.setFrom(BraceCs)
            BoltCS.Origin = ptEnd
            BoltCS.RotateCSAroundX(-Math.PI / 2)
            Dim BrBottomBolt As Bolt = ThisJoint.CreateBoltInfinitMid(m_DiagonalBraceBoltsRole,
                                                                       BoltGrade,
                                                                       BoltType, 0.0, 0.0,
                                                                       1.0, 1.0,
                                                                       m_DiagonalBrace.BoltsDiameter, BoltCS)
            BrBottomBolt.AssemblyLocation = eAssembleLocation.eTOP
            BrBottomBolt.BoltSet = BoltAssembly
            BrBottomBolt.SetHoleTolerance(2, True)
            BrBottomBolt.BindingLengthAddition = 6.0
            BoltObjectsArray = ThisJoint.CreateObjectsArray()
            BoltObjectsArray.Add(DiagonalBrace)
            BoltObjectsArray.Add(Purlins.Item(m_PurlinCount + 1))
            BrBottomBolt.Connect(BoltObjectsArray, eAssembleLocation.eTOP)
            ResultObjects.Add(BrBottomBolt)
            Dim tempPurlin1 As AstSTEELAUTOMATIONLib.StraightBeam = Purlins.Item(m_PurlinCount + 1)
            BracePitchV.setFrom(SystemCS.ZAxis)
            BracePitchV.Normalize()
            BracePitchV.Multiply(PurlinData.GaugeLine2 * -1)
            ptPlane.setFrom(ptEnd)
            ptPlane.Add(BracePitchV)
            BoltCS.Origin = ptPlane
            Dim HolePatternx As AstSTEELAUTOMATIONLib.Hole = tempPurlin1.CreateHolePattern(PurHoleRole, eHoleType.eSLOTTED,
                                                       ePatternArranger.eRectangular,
                                                       m_DiagonalBrace.BoltsDiameter + 2.0,
                                                       eBeamEnd.eBeamStart,
                                                      BoltCS)
            HolePatternx.SetRectangularArrangerInfo(0.0, 0.0, 1, 1)
            ResultObjects.Add(HolePatternx)
        End If

    End Function

#End Region


End Class
