Imports System.IO

Public Class LatticeBeamTests

    Private Shared ReadOnly ModelDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "examples", "models")

    Friend Shared Function Insert(modelName As String, ParamArray extraLines As String()) As Object
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllLines(file, IO.File.ReadAllLines(Path.Combine(ModelDir, modelName)).Concat(extraLines))
        Return JointHost.Program.Insert(JointHost.Program.LoadModel(file))
    End Function

    Friend Shared Function Parts(rule As Object) As List(Of String)
        Dim list As New List(Of String)
        For Each o As Object In rule.Joint.CreatedObjects
            list.Add(o.ToString())
        Next
        Return list
    End Function

    <Fact>
    Public Sub InsertBuildsLacingsBetweenNodesAndOneWeld()
        Dim rule As Object = Insert("lattice-beam.model")
        Dim p As List(Of String) = Parts(rule)
        Assert.Equal(5, p.Where(Function(s) s.StartsWith("StraightBeam role=Lacing")).Count())
        Assert.Equal(10, p.Where(Function(s) s.StartsWith("BeamShortening")).Count())
        Assert.Single(p.Where(Function(s) s.StartsWith("Weld")))
    End Sub

End Class
