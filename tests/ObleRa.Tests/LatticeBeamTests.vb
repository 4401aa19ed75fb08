Public Class LatticeBeamTests

    <Fact>
    Public Sub InsertBuildsLacingsBetweenNodesAVerticalAndOneWeld()
        Dim p As List(Of String) = Parts(Insert("lattice-beam.model"))
        Assert.Equal(5, Count(p, "StraightBeam role=Lacing"))
        Assert.Equal(1, Count(p, "StraightBeam role=Vertical"))
        Assert.Equal(12, Count(p, "BeamShortening"))
        Assert.Equal(1, Count(p, "Weld"))
    End Sub

End Class
