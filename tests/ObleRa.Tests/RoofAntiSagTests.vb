''' <summary>
''' Exercises the roof anti-sag joint end to end. Each test inserts a sample model through Insert,
''' sometimes with extra lines: "set" lines override joint properties, "page N control value" lines
''' act as dialog edits, and "pick"/"picks" lines replace all of the sample's picks and page edits.
''' The test then reads the created objects back as text lines from Parts. Counts go by line prefix
''' or, through Beams, by section name. Tests that inspect the host's message list clear it first,
''' so messages from earlier inserts don't count.
''' </summary>
Public Class RoofAntiSagTests

    ''' <summary>The beams of one section the joint created.</summary>
    Private Shared Function Beams(p As List(Of String), section As String) As List(Of String)
        ' A part's text shows its section as "class/name" followed by a space, so the leading "/"
        ' and trailing space match only that exact name: "RL 200" would not match a longer name
        ' such as "RL 2000".
        Return p.Where(Function(s) s.StartsWith("StraightBeam") AndAlso s.Contains("/" & section & " ")).ToList()
    End Function

    <Fact>
    Public Sub InsertBuildsARestrainedStrutPerGapAtMidSpanWithHolesAndTheEavesBrace()
        Dim p As List(Of String) = Parts(Insert("roof-antisag-standard.model"))
        Assert.Equal(5, Beams(p, "RL 200").Count)
        ' Every RL 200 strut must begin at x 2500, so the sample gives exactly one row, and all
        ' five struts share it.
        Assert.True(Beams(p, "RL 200").All(Function(s) s.Contains("from (2500.0,")))
        Assert.Equal(6, Count(p, "Hole role=Hole round"))
        Assert.Single(Beams(p, "EB 60"))
        Assert.Single(Beams(p, "PP 100x3"))
        Assert.Equal(1, Count(p, "Bolt role=EavesStiffenerBolts 8.8 CSK"))
        Assert.Equal(1, Count(p, "Weld"))
    End Sub

    <Fact>
    Public Sub PurlinCleatBoltsLandOnTheWebAndAngleStrutsEndTheirGapClearOfIt()
        ' P2's web is 2 thick about y 1477.2: the cleat bolt sits on its up-slope face, and the AD strut below is cut
        ' 10 short of its down-slope face (EndGap 5 + Thickness 2 along the slope, measured from the face the ray meets).
        Dim p As List(Of String) = Parts(Insert("roof-antisag-diagonals.model"))
        ' The prefix ends inside the connects list, so further objects listed after P2 don't
        ' affect the match, while the position and axis are checked to one decimal.
        Assert.Contains(p, Function(s) s.StartsWith("Bolt role=StrutBolts 8.8 HSFG d=12 1x2 pitch 0x100 at (2500.0,1478.2,6260.7) axis (0.000,0.985,0.174) site connects [Cold_Rolled_Acc#48000,P2,"))
        Assert.Contains(p, Function(s) s.StartsWith("BeamShortening at end of AD 200: plane (2500.0,1466.4,6258.6)"))
    End Sub

    <Fact>
    Public Sub RestraintPageSagBarTypeNoneRebuildsWithoutStruts()
        ' No pick line is added, so the sample's own picks and page edits stay, and this page 1
        ' edit is applied on top of them.
        Dim rule As Object = Insert("roof-antisag-standard.model", "page 1 SagBarTypeList None")
        Dim p As List(Of String) = Parts(rule)
        ' The dialog edit must reach the rule's property, not just the parts.
        Assert.Equal("None", rule.SagbarType)
        Assert.Empty(Beams(p, "RL 200"))
        Assert.Equal(0, Count(p, "Hole role=Hole round"))
        ' Turning the sag bars off removes the struts and their holes, but the eaves brace is
        ' still built.
        Assert.Single(Beams(p, "EB 60"))
    End Sub

    <Fact>
    Public Sub DiagonalsPageLevelRebuildsBracesWithBoltsAndSlottedHoles()
        ' With the design rule check off, the typed level list is kept as entered, trailing comma
        ' included, as the next assertion checks.
        Dim rule As Object = Insert("roof-antisag-standard.model", "page 2 DbDesignRuleCheck False", "page 2 DbPurlinLevelsList 3,")
        Dim p As List(Of String) = Parts(rule)
        Assert.Equal("3,", rule.DiagonalBracePurlinLevels)
        ' One level gives two TDB 50 braces, each with one bolt and one slotted hole.
        Assert.Equal(2, Beams(p, "TDB 50").Count)
        Assert.Equal(2, Count(p, "Bolt role=DiagonalBraceBolts"))
        Assert.Equal(2, Count(p, "Hole role=Hole#20 slotted"))
    End Sub

    <Fact>
    Public Sub CantileverPageReplacesTheRestraintPageAndSetsTheRowFromTheStubEnd()
        ' The Cantilever condition changes which page is first, so "page 1" here addresses the
        ' cantilever page's RestraintOffsetEdit, and the row moves to x 1000.
        Dim rule As Object = Insert("roof-antisag-standard.model", "set RoofCondition Cantilever", "page 1 RestraintOffsetEdit 1000")
        Assert.True(Beams(Parts(rule), "RL 200").All(Function(s) s.Contains("from (1000.0,")))
        Dim pages As New RulePageArray
        rule.GetUserPages(pages, New PropertySheetData)
        Assert.IsType(Of ObleRa.TalvedexCantileverSystemPage)(pages(0))
        Assert.IsType(Of ObleRa.TalvedexRoofDiagonalsPage)(pages(1))
        ' The page is built after the insert and must show the edited offset back, read through
        ' the unit control's DoubleValue.
        Assert.Equal(1000.0, CType(CType(pages(0), Control).Controls.Find("RestraintOffsetEdit", True)(0), AxASTCONTROLSLib.AxAstUnitControl).DoubleValue)
    End Sub

    <Fact>
    Public Sub SaveAndReopenRebuildTheSameParts()
        Dim rule As Object = Insert("roof-antisag-diagonals.model")
        Dim before As List(Of String) = Parts(rule)
        ' Assert.Equal on the two lists compares them item by item in order, so a reopened joint
        ' must rebuild the same parts in the same sequence.
        Assert.Equal(before, Parts(JointHost.Program.Reopen(rule)))
    End Sub

    <Fact>
    Public Sub ExportGivesTheRuleTablesAndIds()
        Dim filer As New IRuleExportFiler
        Insert("roof-antisag-standard.model").GetExportData(filer)
        ' Export keys are a mix of table names (strings) and a numeric id, hence a list of Object.
        Dim items As List(Of Object) = filer.Items.Select(Function(kv) kv.Key).ToList()
        Assert.Contains("UK_CMB_AntiSagStrutSysType_3", items)
        Assert.Contains("UK_CMB_SagBarType_2", items)
        Assert.Contains(83945, items)
    End Sub

    <Fact>
    Public Sub ExistingCleatsSetOutTheRowsAndTakeTheBraces()
        Dim rule As Object = Insert("roof-antisag-cleats.model")
        Dim p As List(Of String) = Parts(rule)
        ' The cleats in this sample fix the set-outs: 1500 to the first row, then 2000 more to the
        ' second.
        Assert.Equal(1500.0, rule.SettingOut1)
        Assert.Equal(2000.0, rule.SettingOut2)
        ' Rows fall at running sums of the set-outs: 1500, then 1500 + 2000 = 3500, with five
        ' struts in each row.
        Assert.Equal(5, Beams(p, "RL 200").Where(Function(s) s.Contains("from (1500.0,")).Count)
        Assert.Equal(5, Beams(p, "RL 200").Where(Function(s) s.Contains("from (3500.0,")).Count)
        For Each cleat As String In {"C1", "C2", "C3", "C4"}
            ' The commas around the cleat name keep C1 from matching a longer name inside a
            ' connects list; each cleat must carry exactly one weld.
            Assert.Single(p.Where(Function(s) s.StartsWith("Weld") AndAlso s.Contains("," & cleat & ",")))
        Next
        Assert.Empty(Beams(p, "EBC 150"))
    End Sub

    <Fact>
    Public Sub FourCleatsAtTheEavesSetOutThreeRows()
        ' These picks replace the sample's picks and page edits entirely, so the whole pick
        ' sequence is restated, now listing the added cleats C5 and C6, each bolted to EB.
        Dim rule As Object = Insert("roof-antisag-cleats.model",
            "beam C5 ""MET"" ""MET EBC170"" 2460 -330 5815 2460 -330 5985", "bolt W5 12 2500 -365 5900 0 1 0 1 1 0 0 EB C5",
            "beam C6 ""MET"" ""MET EBC170"" 4460 -330 5815 4460 -330 5985", "bolt W6 12 4500 -365 5900 0 1 0 1 1 0 0 EB C6",
            "picks P1 P2 P3 P4 P5 P6", "pick EB", "pick RB", "picks C1 C2 C5 C6", "pick -")
        ' Four cleats give three gaps: 1500, then 2500 - 1500 = 1000, then 3500 - 2500 = 1000.
        ' That means three rows of five struts, which is the 15 below.
        Assert.Equal({1500.0, 1000.0, 1000.0}, {rule.SettingOut1, rule.SettingOut2, rule.SettingOut3})
        Assert.Equal(15, Beams(Parts(rule), "RL 200").Count)
    End Sub

    <Fact>
    Public Sub TheBraceLevelListOpensFromItsHeaderAndATickRebuildsTheBraces()
        Dim rule As Object = Insert("roof-antisag-diagonals.model")
        ' Page 2 already has levels 2 and 4 ticked from the sample; ticking level 1 gives the
        ' header text and the stored list "1,2,4,".
        Assert.Equal("Level 1, Level 2, Level 4", TickLevel(rule, 2, "DbPurlinLevelsList", 1))
        Assert.Equal("1,2,4,", rule.DiagonalBracePurlinLevels)
        ' Three levels give six braces, two per level as in the single-level case above.
        Assert.Equal(6, Beams(Parts(rule), "TDB 50").Count)
    End Sub

    <Fact>
    Public Sub CleatsAtOtherSetOutsOnTheTwoSidesAreRefused()
        ' Each pair moves one cleat coordinate by 100 in x, so the cleats on the two sides no
        ' longer share a set-out.
        Dim file As String = Rewritten("roof-antisag-cleats.model", "3460 7716", "3560 7716", "3500 7751", "3600 7751")
        JointHost.Program.Messages.Clear()
        Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Sub() Insert(file))
        ' The expected message is read from the database by its id rather than written out, so the
        ' test follows the stored text.
        Assert.Contains(ASBaseLibrary.GeneralHelpers.DatabaseUtilities.GetGUIString(83586), JointHost.Program.Messages)
    End Sub

    <Fact>
    Public Sub DesignRuleBracesATiledRoofAtTheFirstAndComputedLevels()
        ' The Tiled condition leaves the levels to the design rule, which picks levels 1 and 4,
        ' giving four braces.
        Dim rule As Object = Insert("roof-antisag-standard.model", "set RoofCondition Tiled")
        Assert.Equal("1,4,", rule.DiagonalBracePurlinLevels)
        Assert.Equal(4, Beams(Parts(rule), "TDB 50").Count)
    End Sub

    <Fact>
    Public Sub BracesOutsideTheAngleLimitsAreReportedAndMarked()
        JointHost.Program.Messages.Clear()
        ' Raising the minimum angle to 35 puts levels 2 and 4 outside the limits; each message
        ' names its level and the range 35 to 47.5.
        Dim p As List(Of String) = Parts(Insert("roof-antisag-diagonals.model", "set MinimumDiagonalBraceAngle 35"))
        Assert.Contains(JointHost.Program.Messages, Function(m) m.Contains("purlin level 2") AndAlso m.Contains("35 and 47.5"))
        Assert.Contains(JointHost.Program.Messages, Function(m) m.Contains("purlin level 4"))
        ' Out-of-range braces are still drawn, but with the MET-Unavailable section, so no TDB 50
        ' brace remains.
        Assert.Equal(4, Beams(p, "MET-Unavailable").Count)
        Assert.Empty(Beams(p, "TDB 50"))
    End Sub

    <Fact>
    Public Sub NonRestrainedCladdingTakesAngleStrutsWithEndCleatsAndWelds()
        ' NonRestrained cladding switches the sag bar type to Angle: SA 200 angle struts replace
        ' the RL 200 struts.
        Dim rule As Object = Insert("roof-antisag-standard.model", "set CladdingType NonRestrained")
        Dim p As List(Of String) = Parts(rule)
        Assert.Equal("Angle", rule.SagbarType)
        Assert.Empty(Beams(p, "RL 200"))
        Assert.Equal(5, Beams(p, "SA 200").Count)
        ' Ten cleats for the five angle struts, counted by either of two role prefixes.
        Assert.Equal(10, p.Where(Function(s) s.StartsWith("StraightBeam role=Cold_Rolled_Acc#28") OrElse s.StartsWith("StraightBeam role=Cold_Rolled_Acc#48")).Count)
        Assert.Equal(6, Count(p, "Weld"))
        ' At the ridge too the cleat runs its full length, centred on the angle strut's two bolts at (1500, 7387.1, 7302.6).
        Assert.Contains(Parts(Insert("roof-antisag-cleats.model", "set CladdingType NonRestrained")), Function(s) s.StartsWith("StraightBeam role=Cold_Rolled_Acc#750 section=Talvedex Purlin Cleat/PC 200 from (1467.0,7373.2,7381.4) to (1467.0,7401.0,7223.8)"))
    End Sub

    <Theory>
    <MemberData(NameOf(CatalogueMembers), "Purlin", MemberType:=GetType(Models))>
    Public Sub EachPurlinOfTheCatalogueTakesStrutsCleatsAndBracesOfItsDepth(className As String, sectionName As String)
        ' WithMembers writes a rewritten model to a temporary path, and Insert deletes that file
        ' after reading it.
        Dim p As List(Of String) = Parts(Insert(WithMembers("roof-antisag-diagonals.model", className, sectionName)))
        ' Characters 4 to 6 of the section name give its depth: for "TZ 20016", Substring(3, 3) is
        ' "200". Parts are then matched by section names ending in that depth just before " from".
        Dim ofDepth As List(Of String) = p.Where(Function(s) s.Contains(" " & sectionName.Substring(3, 3) & " from")).ToList()
        Assert.Equal(5, ofDepth.Where(Function(s) s.Contains("section=Talvedex Strut/")).Count())
        Assert.Equal(9, ofDepth.Where(Function(s) s.Contains("section=Talvedex Purlin Cleat/")).Count())
        Assert.Equal(4, Count(p, "StraightBeam role=Cold_Rolled_Diag_Tie"))
    End Sub

End Class
