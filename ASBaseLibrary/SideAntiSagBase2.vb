''' <summary>Base of the side-rail anti-sag rule.</summary>
Public Class SideAntiSagBase2
    Inherits ASRuleBase

    ''' <summary>The material thickness of a cold-rolled rail's section.</summary>
    Public Shared Function GetRailThickness(rail As StraightBeam, manufacturerName As String) As Double
        Return rail.getProfType().getGeometricalData(eProfCommonData.eWebThickness)
    End Function
End Class

