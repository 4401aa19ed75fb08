Public Class LatticeBeamTests

    Private Shared Function Lacings(rule As Object) As List(Of String)
        Return Starting(Parts(rule), "StraightBeam role=Lacing")
    End Function

    Private Shared Function Vertical(p As List(Of String)) As String
        Return p.Single(Function(s) s.StartsWith("StraightBeam role=Vertical#3333"))
    End Function

    <Fact>
    Public Sub InsertBuildsAlternatingLacingsTheVerticalAskedForAndOneWeld()
        Dim rule As Object = Insert("lattice-beam.model")
        Dim p As List(Of String) = Parts(rule)
        Dim l As List(Of String) = Lacings(rule)
        Assert.Equal(5, l.Count)
        Assert.Contains("from (500.0,985.2,0.0) to (2000.0,14.8,0.0)", l(0))
        Assert.Contains("from (2000.0,14.8,0.0) to (3500.2,985.4,0.0)", l(1))
        Assert.Contains("from (5000.0,-5.4,0.0) to (5000.0,949.0,0.0)", Vertical(p))
        Assert.Equal(12, Count(p, "BeamShortening"))
        Assert.Equal(1, Count(p, "Weld"))
        Assert.Contains("from (500.0,50.0,0.0) to (500.0,950.0,0.0)", rule.Joint.InputObjects(2).ToString())
    End Sub

    <Fact>
    Public Sub SwapOnPage1RebuildsWithTheSlopesFlipped()
        Dim l As List(Of String) = Lacings(Insert("lattice-beam.model", "page 1 SwapLacingSlopeDirectionCheck True"))
        Assert.Equal(5, l.Count)
        Assert.Matches("from \(500\.0,1[0-9]\.[0-9],0\.0\) to \(2000\.0,98[0-9]\.[0-9],0\.0\)", l(0))
    End Sub

    <Fact>
    Public Sub FreeEndDistanceOnPage2MovesTheVerticalsFarEnd()
        Dim p As List(Of String) = Parts(Insert("lattice-beam.model", "page 2 FreeEndDistanceEdit 300"))
        Assert.Contains("to (5300.0,949.0,0.0)", Vertical(p))
    End Sub

    <Fact>
    Public Sub TwoSetOutMembersGiveOneLacingLengthenedToThem()
        Dim p As List(Of String) = Parts(Insert("lattice-beam.model", "pick TC start", "pick BC start", "picks S1 S2"))
        Assert.Equal(1, Count(p, "StraightBeam role=Lacing"))
        Assert.Contains("from (500.0,985.2,0.0) to (2000.0,14.8,0.0)", p(0))
    End Sub

    <Fact>
    Public Sub TopChordFallingTowardItsPickedEndTakesTheNodesOnItsFaceAndTheFreeEndAlongIt()
        Dim p As List(Of String) = Parts(Insert("lattice-beam.model",
            "beam BC ""Sections_square_cold BS EN10210-2 1990"" ""SHS 80x80x5"" 0 0 0 8000 0 0",
            "beam TC ""Sections_square_cold BS EN10210-2 1990"" ""SHS 100x100x5"" 0 1700 0 8000 900 0",
            "pick TC end", "pick BC start", "picks S1 S2 S3 S4 S5",
            "page 2 SelectPositionUpDown 2", "page 2 CreateAdditionalLacingCheck True", "page 2 FreeEndDistanceEdit 150"))
        ' The top chord's face at x 6500 is at 1700 - 650 - 50 / cos(atan 0.1) = 999.75; the node lies the tolerance (1)
        ' square to the chord below it, and its cut is square to the chord.
        Assert.Contains("BeamShortening at start of SHS 50x50x3: plane (6500.0,998.7,0.0) normal (-0.100,-0.995,0.000)", p)
        ' The vertical at node 2 (x 5000, counted from the picked end at x 8000) ends 150 along the chord from the point
        ' above the node, toward x 0: x 5000 - 150 cos(atan 0.1), on the face less the tolerance.
        Assert.Contains("to (4850.7,1163.7,0.0)", p.Single(Function(s) s.StartsWith("StraightBeam role=Vertical")))
    End Sub

    ''' <summary>x where the lacing's face toward x = nodeX crosses the node line y = nodeY, the face lying half the
    ''' section's in-plane size (RHS 120x60: depth along the CS's Z, width along its Y) off the axis.</summary>
    Private Shared Function FaceX(lacing As Object, nodeY As Double, nodeX As Double) As Double
        Dim cs As Object = lacing.getSysCSStart()
        Dim half As Double = (Math.Abs(cs.XAxis.x * cs.ZAxis.y - cs.XAxis.y * cs.ZAxis.x) * 120 + Math.Abs(cs.XAxis.x * cs.YAxis.y - cs.XAxis.y * cs.YAxis.x) * 60) / 2
        Dim x As Double = lacing.StartPoint.x + (nodeY - lacing.StartPoint.y) * cs.XAxis.x / cs.XAxis.y
        Return x + Math.Sign(nodeX - x) * half / Math.Abs(cs.XAxis.y)
    End Function

    <Fact>
    Public Sub UnrotatedRectangularLacingsHaveTheirDepthInThePlaneAndTheGapAskedFor()
        Dim rule As Object = Insert("lattice-beam.model", "set LacingProfileClassName ""Sections_rectangular_cold BS EN10219-2 1997""", "set LacingProfileSectionName ""RHS 120x60x5""")
        Dim l As New List(Of Object)
        For Each o As Object In rule.Joint.CreatedObjects
            If o.ToString().StartsWith("StraightBeam role=Lacing") Then l.Add(o)
        Next
        Assert.Equal(0.0, CDbl(l(0).getSysCSStart().ZAxis.z), 6)
        ' At the bottom node x 2000 (on the face 50 plus the tolerance 1), the faces of lacings 1 and 2 stand the
        ' default gap (20) apart.
        Assert.InRange(FaceX(l(1), 51, 2000) - FaceX(l(0), 51, 2000), 19.9, 20.1)
    End Sub

    <Fact>
    Public Sub CurvedBottomChordTrimsTheSetOutMembersOnTheArcsFace()
        Dim rule As Object = Insert("lattice-beam-curved-bottom.model")
        ' The arc's outer face has radius 20500 + 50 about (4500,-20000): at x 500 it is at sqrt(20550² - 4000²) - 20000.
        Assert.Contains("from (500.0,156.9,0.0) to (500.0,1450.0,0.0)", rule.Joint.InputObjects(2).ToString())
        Assert.Contains("from (5000.0,543.9,0.0) to (5000.0,1450.0,0.0)", rule.Joint.InputObjects(5).ToString())
    End Sub

    <Fact>
    Public Sub SaveAndReopenRebuildsTheSameParts()
        Dim rule As Object = Insert("lattice-beam.model")
        Dim before As List(Of String) = Parts(rule)
        Assert.Equal(before, Parts(JointHost.Program.Reopen(rule)))
    End Sub

    <Fact>
    Public Sub ExportGivesTheDefaultsAndTemplateTables()
        Dim filer As New IRuleExportFiler
        Insert("lattice-beam.model").GetExportData(filer)
        Assert.Equal({"UK1_DFT_TalvedexLatticeBeam", "UK1_TPT_TalvedexLatticeBeam"}, filer.Items.Select(Function(kv) CStr(kv.Key)))
    End Sub

    <Fact>
    Public Sub SetOutMemberOfAnotherSectionIsRefusedWithTheRulesMessage()
        JointHost.Program.Messages.Clear()
        Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Function() Insert("lattice-beam-wrong-setout.model"))
        Assert.Contains(JointHost.Program.Messages, Function(m) m.Contains("The set-out member S3 has another section"))
    End Sub

End Class
