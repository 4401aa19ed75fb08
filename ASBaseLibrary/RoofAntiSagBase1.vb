''' <summary>Base of the roof anti-sag rule; its Shared helpers serve the other rules too.</summary>
Public Class RoofAntiSagBase1
    Inherits ASRuleBase

    Private Const BeamAttributesCode As Integer = 1, BoltAttributesCode As Integer = 2

    ''' <summary>Lets beams made with this role carry the rule's attributes (material, coating, name, ...).</summary>
    Public Shared Sub EnableBeamAttributes(role As Role)
        role.Attribute(BeamAttributesCode) = True
    End Sub

    ''' <summary>Lets bolts made with this role carry the rule's attributes (grade, type, assembly).</summary>
    Public Shared Sub EnableBoltAttributes(role As Role)
        role.Attribute(BoltAttributesCode) = True
    End Sub

    ''' <summary>Fills data with the strut, cleat and bolt data of a strut section.</summary>
    Public Shared Sub GetStrutData(sectionName As String, data As ColdRolledStrut)
        FillFromTable(data, "UK_SPT_CR_Accessories_Struts", sectionName)
    End Sub

    ''' <summary>Fills data with the eaves brace data of a variant ("Standard", "Standard_1", ...).</summary>
    Public Shared Sub GetEavesBraceData(ByRef data As EavesBrace, variantName As String)
        If data Is Nothing Then data = New EavesBrace
        FillFromTable(data, "UK_SPT_CR_Accessories_EavesBrace", variantName)
    End Sub
End Class

