Imports System.IO

''' <summary>Runs the sample models through the example host, as a user would.</summary>
Friend Module Models
    Friend ReadOnly ModelDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "examples", "models")

    ''' <summary>Inserts the joint of a sample model, with extra model lines appended; extra picks replace the sample's
    ''' picks and page edits. A rewritten model (a full path) is deleted once read.</summary>
    Friend Function Insert(modelName As String, ParamArray extraLines As String()) As Object
        Dim file As String = Path.GetTempFileName()
        Dim sample As IEnumerable(Of String) = IO.File.ReadAllLines(Path.Combine(ModelDir, modelName))
        If extraLines.Any(Function(l) l.StartsWith("pick")) Then sample = sample.Where(Function(l) Not l.StartsWith("pick") AndAlso Not l.StartsWith("page"))
        IO.File.WriteAllLines(file, sample.Concat(extraLines))
        Dim model As JointHost.Program.Model = JointHost.Program.LoadModel(file)
        IO.File.Delete(file)
        If Path.IsPathRooted(modelName) Then IO.File.Delete(modelName)
        Return JointHost.Program.Insert(model)
    End Function

    ''' <summary>A sample model with each match of a pattern replaced (pattern, replacement, ...), written to a temporary file.</summary>
    Friend Function Rewritten(modelName As String, ParamArray replacements As String()) As String
        Dim file As String = Path.GetTempFileName()
        Dim model As String = IO.File.ReadAllText(Path.Combine(ModelDir, modelName))
        For i As Integer = 0 To replacements.Length - 2 Step 2
            model = Text.RegularExpressions.Regex.Replace(model, replacements(i), replacements(i + 1))
        Next
        IO.File.WriteAllText(file, model)
        Return file
    End Function

    ''' <summary>A sample model with its Zed or C members (purlins or rails) of another section.</summary>
    Friend Function WithMembers(modelName As String, className As String, sectionName As String) As String
        Return Rewritten(modelName, """Talvedex (Zeds|Cees)"" ""T[ZC] \d+""", """" & className & """ """ & sectionName & """")
    End Function

    ''' <summary>The member catalogue's members (class, section) whose flag column ("Purlin" or "SideRail") is 1.</summary>
    Public Function CatalogueMembers(flag As String) As List(Of Object())
        Dim lines As String() = IO.File.ReadAllLines(DSCODBCCOMLib.OdbcTable.TablePath("UK_SPT_CR_Accessories"))
        Dim column As Integer = Array.IndexOf(lines(0).Split(","c), flag)
        Return lines.Skip(1).Select(Function(l) l.Split(","c)).Where(Function(f) f(column) = "1").Select(Function(f) New Object() {f(1), f(2)}).ToList()
    End Function

    ''' <summary>One line per object the joint created.</summary>
    Friend Function Parts(rule As Object) As List(Of String)
        Dim list As New List(Of String)
        For Each o As Object In rule.Joint.CreatedObjects
            list.Add(o.ToString())
        Next
        Return list
    End Function

    ''' <summary>Shows a page of the joint dialog, opens its level list from the list's header and ticks one level as the
    ''' user does; returns the header's text.</summary>
    Friend Function TickLevel(rule As Object, page As Integer, listName As String, level As Integer) As String
        Dim pages As New RulePageArray
        rule.GetUserPages(pages, New PropertySheetData)
        Using f As New Form
            f.Controls.Add(CType(pages(page - 1), Control))
            f.Show()
            Dim list As Control = f.Controls.Find(listName, True)(0)
            Dim header As Button = list.Controls.OfType(Of Button)().Single()
            Dim levels As CheckedListBox = list.Controls.OfType(Of CheckedListBox)().Single()
            Assert.True(header.Visible)
            Assert.True(Drawn(header))
            Assert.False(levels.Visible)
            header.PerformClick()
            Assert.True(levels.Visible)
            levels.SetItemChecked(level - 1, True)
            Application.DoEvents()
            Return header.Text
        End Using
    End Function

    ''' <summary>Whether the header draws its text: a dark pixel inside its border.</summary>
    Private Function Drawn(header As Button) As Boolean
        Using shot As New System.Drawing.Bitmap(header.Width, header.Height)
            header.DrawToBitmap(shot, header.ClientRectangle)
            For x As Integer = 5 To shot.Width - 6
                For y As Integer = 3 To shot.Height - 4
                    If shot.GetPixel(x, y).GetBrightness() < 0.3 Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    ''' <summary>The parts' lines that start with prefix.</summary>
    Friend Function Starting(parts As List(Of String), prefix As String) As List(Of String)
        Return parts.Where(Function(s) s.StartsWith(prefix)).ToList()
    End Function

    Friend Function Count(parts As List(Of String), prefix As String) As Integer
        Return Starting(parts, prefix).Count
    End Function
End Module
