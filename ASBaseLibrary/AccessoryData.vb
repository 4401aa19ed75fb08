Public Class StrutCleat
    Public ClassName As String = ""
    Public SectionName As String = ""
    Public Offset As Double
    Public Lenght As Double
    Public Rotation As Double
    Public CSRotation As Double
    Public RefAxis As Integer
End Class

''' <summary>A cold-rolled strut with its end cleat and bolt data (table UK_SPT_CR_Accessories_Struts).</summary>
Public Class ColdRolledStrut
    Public ClassName As String = ""
    Public SectionName As String = ""
    Public RidgeCleatClassName As String = ""
    Public RidgeCleatSectionName As String = ""
    Public DroppedCleatClassName As String = ""
    Public DroppedCleatSectionName As String = ""
    Public HoleType As String = ""
    Public EndGap As Double
    Public HolesPitch_X As Double
    Public BoltDiameter As Double
    Public Offset As Double
    Public CSRotation As Double
    Public PointRefFactor As Double
    Public HolesIn_X As Integer
    Public HolesIn_Y As Integer
    Public NumberOfBolts_X As Integer
    Public NumberOfBolts_Y As Integer
    Public ReadOnly Cleat As New StrutCleat
End Class

''' <summary>Eaves brace, its cleats, packing plate and stiffener data (table UK_SPT_CR_Accessories_EavesBrace).</summary>
Public Class EavesBrace
    Public EavesBeamThickness, EavesBeamGaugeLine1, EavesBeamGaugeLine2, EavesBeamGaugeLine3 As Double
    Public PackingPlateEndDist, PackingPlateHoleDia, WebBoltsDiameter, FlangeHoleDist, FlangeHolePitch, FlangeBoltsDiameter As Double
    Public BottomCleatLength, BottomCleatThickness, BottomPointOffset, TopPointOffset, TopCleatThickness, SetoutDistance As Double
    Public StiffenerBottomGap, StiffenerLength As Double
    Public PpClassName, PpSectionName, BottomCleatClassName, BottomCleatSectionName, TieClassName, TieSectionName As String
    Public StiffenerClassName, StiffenerSectionName As String
End Class

''' <summary>A cold-rolled member's section: the standard key the accessory tables are keyed by, its depth, web gauge
''' lines and thickness (table UK_SPT_CR_Accessories, keyed by section name; depth and thickness default to the profile's).</summary>
Public Class MemberSectionData
    Public StandardKEY As String = ""
    Public Height, GaugeLine1, GaugeLine2, Thickness As Double

    Public Shared Function ForSection(prof As ProfType) As MemberSectionData
        ForSection = New MemberSectionData With {.Height = prof.getGeometricalData(eProfCommonData.profDepth), .Thickness = prof.getGeometricalData(eProfCommonData.eWebThickness)}
        FillFromTable(ForSection, "UK_SPT_CR_Accessories", prof.getSectionName())
    End Function
End Class

Public Class DiagonalBrace
    Public SectionName As String = ""
    Public ClassName As String = ""
    Public OffsetZ As Double
    Public ShortenAtStart As Double
    Public ShortenAtEnd As Double
    Public HolesPitchX As Double
    Public BoltsDiameter As Double
End Class

Friend Module AccessoryTables
    ''' <summary>Fills the fields of data named by the table's header (Cleat.X for the cleat) from the row whose key is key.</summary>
    Friend Sub FillFromTable(data As Object, tableName As String, key As String)
        Dim header As String() = DSCODBCCOMLib.OdbcTable.ReadFile(DSCODBCCOMLib.OdbcTable.TablePath(tableName))(0)
        Dim table As New DSCODBCCOMLib.OdbcTable
        table.SetCurrent(tableName)
        If table.SetCurrentKey(key) < 0 Then Throw New CancelRuleException("No accessory data for " & key & " in " & tableName)
        For i As Integer = 1 To header.Length - 1
            Dim target As Object = data, name As String = header(i), value As String = table.GetAt(i)
            If name.StartsWith("Cleat.") Then
                target = CallByName(data, "Cleat", CallType.Get)
                name = name.Substring(6)
            End If
            Dim f As Reflection.FieldInfo = target.GetType().GetField(name)
            If f IsNot Nothing AndAlso value <> "" Then f.SetValue(target, Convert.ChangeType(value, f.FieldType, Globalization.CultureInfo.InvariantCulture))
        Next
    End Sub
End Module

