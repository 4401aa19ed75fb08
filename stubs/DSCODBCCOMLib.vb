' Stand-in for the CAD host's table-access type library (DSCODBCCOMLib): tables are CSV files in a Data folder.
Imports System.Globalization
Imports System.IO

Namespace DSCODBCCOMLib

    ''' <summary>One table (a CSV file: header line, then rows; column 0 is the row key) with search criteria and a current row.</summary>
    Public Class OdbcTable
        Private Shared ReadOnly m_Cache As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Criteria As New Dictionary(Of Integer, Object)
        Private m_Rows As New List(Of String())
        Private m_Current As Integer = -1

        Public Sub SetCurrent(tableName As String)
            m_Rows = ReadRows(tableName)
            m_Criteria.Clear()
            m_Current = -1
        End Sub

        Public Sub AddSearchCriteria(column As Integer, value As Object)
            m_Criteria(column) = value
        End Sub

        ''' <summary>Makes the first row matching every criterion current and returns its index, or -1. The criteria are used up.</summary>
        Public Function Search() As Integer
            m_Current = m_Rows.FindIndex(Function(r) m_Criteria.All(Function(c) Cell(r, c.Key) IsNot Nothing AndAlso SameValue(Cell(r, c.Key), c.Value)))
            m_Criteria.Clear()
            Return m_Current
        End Function

        Public Function SetCurrentKey(key As Object) As Integer
            m_Current = m_Rows.FindIndex(Function(r) SameValue(Cell(r, 0), key))
            Return m_Current
        End Function

        Public Function GetAt(column As Integer) As String
            If m_Current < 0 Then Return ""
            Return If(Cell(m_Rows(m_Current), column), "")
        End Function

        Private Shared Function Cell(row As String(), column As Integer) As String
            Return If(column >= 0 AndAlso column < row.Length, row(column), Nothing)
        End Function

        Friend Shared Function SameValue(cellText As String, value As Object) As Boolean
            Dim a As String = If(cellText, "").Trim(), b As String = Convert.ToString(value, CultureInfo.InvariantCulture).Trim()
            Dim x, y As Double
            If Double.TryParse(a, NumberStyles.Float, CultureInfo.InvariantCulture, x) AndAlso Double.TryParse(b, NumberStyles.Float, CultureInfo.InvariantCulture, y) Then Return x = y
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Rows of the table without the header. A leading "AstorRules." (the rules DSN, maybe repeated) is ignored.</summary>
        Public Shared Function ReadRows(tableName As String) As List(Of String())
            Dim all As List(Of String()) = ReadFile(TablePath(tableName))
            Return all.Skip(1).ToList()
        End Function

        ''' <summary>The CSV file of a table: in the Data folder beside this assembly or the application.</summary>
        Public Shared Function TablePath(tableName As String) As String
            Dim name As String = If(tableName, "").Trim()
            Do While name.StartsWith("AstorRules.", StringComparison.OrdinalIgnoreCase)
                name = name.Substring(11)
            Loop
            Dim dirs() As String = {Path.Combine(AssemblyFolder, "Data"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")}
            For Each d As String In dirs
                Dim f As String = Path.Combine(d, name & ".csv")
                If File.Exists(f) Then Return f
            Next
            Throw New FileNotFoundException("Table " & name & " not found: no " & name & ".csv in " & String.Join(", ", dirs), name & ".csv")
        End Function

        Friend Shared ReadOnly Property AssemblyFolder As String
            Get
                Return Path.GetDirectoryName(New Uri(GetType(OdbcTable).Assembly.CodeBase).LocalPath)
            End Get
        End Property

        ''' <summary>All lines of a CSV file, header included, each split into trimmed fields ("..." may hold commas, "" is a quote).</summary>
        Public Shared Function ReadFile(fileName As String) As List(Of String())
            SyncLock m_Cache
                Dim rows As List(Of String()) = Nothing
                If m_Cache.TryGetValue(fileName, rows) Then Return rows
                rows = New List(Of String())
                For Each line As String In File.ReadAllLines(fileName)
                    If line.Trim() = "" Then Continue For
                    Dim fields As New List(Of String), sb As New Text.StringBuilder(), quoted As Boolean = False
                    For i As Integer = 0 To line.Length - 1
                        Dim ch As Char = line(i)
                        If quoted Then
                            If ch = """"c AndAlso i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                                sb.Append(ch)
                                i += 1
                            ElseIf ch = """"c Then
                                quoted = False
                            Else
                                sb.Append(ch)
                            End If
                        ElseIf ch = """"c Then
                            quoted = True
                        ElseIf ch = ","c Then
                            fields.Add(sb.ToString().Trim())
                            sb.Clear()
                        Else
                            sb.Append(ch)
                        End If
                    Next
                    fields.Add(sb.ToString().Trim())
                    rows.Add(fields.ToArray())
                Next
                m_Cache(fileName) = rows
                Return rows
            End SyncLock
        End Function
    End Class

    Public Class OdbcTableClass
        Inherits OdbcTable
    End Class

End Namespace
