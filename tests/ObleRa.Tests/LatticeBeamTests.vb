Public Class LatticeBeamTests

    Private Shared Function Lacings(rule As Object) As List(Of String)
        Return Parts(rule).Where(Function(s) s.StartsWith("StraightBeam role=Lacing")).ToList()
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
    Public Sub SaveAndReopenRebuildsTheSameParts()
        Dim rule As Object = Insert("lattice-beam.model")
        Dim before As List(Of String) = Parts(rule)
        Assert.Equal(before, Parts(JointHost.Program.Reopen(rule)))
    End Sub

    <Fact>
    Public Sub SetOutMemberOfAnotherSectionIsRefusedWithTheRulesMessage()
        JointHost.Program.Messages.Clear()
        Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Function() Insert("lattice-beam-wrong-setout.model"))
        Assert.Contains(JointHost.Program.Messages, Function(m) m.Contains("The set-out member S3 has another section"))
    End Sub

End Class
