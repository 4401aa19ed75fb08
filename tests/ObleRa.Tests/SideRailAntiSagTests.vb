''' <summary>
''' Tests the side rail anti-sag joint on three sample walls: rails under an eaves beam, rails fixed
''' by a vertical face, and a tall wall of C rails. Each test inserts a sample, sometimes with
''' "set", "page" or "pick" lines or with rewritten members, and checks the created parts' text
''' lines by prefix. Counts go by prefix, so a role such as "SRS#6" also takes in "SRS#600" and
''' "SRS#63". Brace levels are ticked through TickLevel, and the dialog pages are read through
''' UserPages and ComboKey.
''' </summary>
Public Class SideRailAntiSagTests
    Private Const Eaves As String = "side-rail-eaves.model", Vertical As String = "side-rail-vertical.model", TallC As String = "side-rail-tall-c.model"

    <Fact>
    Public Sub InsertBuildsStrutsEavesHangerAndBracesAtTheChosenLevels()
        Dim p As List(Of String) = Parts(Insert(Eaves))
        ' The prefix "SRS#6" also matches the SRS#600 strut below and the two SRS#63 parts, so the
        ' eight includes them.
        Assert.Equal(8, Count(p, "StraightBeam role=SRS#6"))
        Assert.Contains(p, Function(s) s.StartsWith("StraightBeam role=SRS#600 section=Talvedex Strut/SRS 70 from (3014.0,-0.8,-10.0) to (3014.0,1799.2,-10.0)"))
        Assert.Equal(2, Count(p, "StraightBeam role=SRS#63"))
        Assert.Equal(2, Count(p, "StraightBeam role=Cold_Rolled_Acc#43"))
        Assert.Equal(2, Count(p, "StraightBeam role=Cold_Rolled_Acc#33"))
        Assert.Equal(2, Count(p, "StraightBeam role=Cold_Rolled_Tie#20"))
        ' The brace crosses the bay diagonally, from x 2900 at y 0.8 down the wall to x 50 at y
        ' 1799.2.
        Assert.Contains(p, Function(s) s.StartsWith("StraightBeam role=Cold_Rolled_Tie#200 section=Talvedex Diagonal Brace/DB 50x2 from (2900.0,0.8,35.0) to (50.0,1799.2,35.0)"))
        Assert.Equal(2, Count(p, "StraightBeam role=Cold_Rolled_Tie#22"))
        ' "Cold_Rolled_Tie#" takes in every tie counted above: the two "#20" lines (among them the
        ' #200 brace) and the two "#22" lines, four in all.
        Assert.Equal(4, Count(p, "StraightBeam role=Cold_Rolled_Tie#"))
    End Sub

    <Fact>
    Public Sub AnEditOnEachPageRebuildsTheJoint()
        ' With RCR chosen on page 1, six RCR struts are built.
        Assert.Equal(6, Count(Parts(Insert(Eaves, "page 1 StrutTypeList RCR")), "StraightBeam role=RCR#8"))
        ' TZ 20020's gauge lines lie 50 and 150 from its top, so each RCR bolt pair is centred at mid-depth (z 0).
        Assert.Contains(Parts(Insert(WithMembers(Eaves, "Talvedex Zeds", "TZ 20020"), "page 1 StrutTypeList RCR")), Function(s) s.StartsWith("Bolt role=Bolt#1 8.8 SET d=12 1x2 pitch 0x100 at (3000.0,1.0,0.0)"))
        ' On the vertical sample, the Narrow fixing face on page 2 gives HCS struts; page 3 of the
        ' eaves sample turns the eaves hanger off, leaving no SRS#63 part.
        Assert.Equal(6, Count(Parts(Insert(Vertical, "page 2 VerticalRailFixingFaceList Narrow")), "StraightBeam role=HCS#8"))
        Assert.Equal(0, Count(Parts(Insert(Eaves, "page 3 EavesHangerStrutCheck False")), "StraightBeam role=SRS#63"))
    End Sub

    <Fact>
    Public Sub TheBraceLevelListOpensFromItsHeaderAndATickRebuildsTheBraces()
        Dim rule As Object = Insert(Eaves)
        ' Page 4 starts with levels 1 and 3 ticked; ticking level 2 gives the header text and the
        ' stored list "1,2,3,", with six ties instead of four.
        Assert.Equal("Level 1, Level 2, Level 3", TickLevel(rule, 4, "DbRailLevelsList", 2))
        Assert.Equal("1,2,3,", rule.DiagonalBraceRailLevels)
        Assert.Equal(6, Count(Parts(rule), "StraightBeam role=Cold_Rolled_Tie#"))
    End Sub

    <Fact>
    Public Sub RailsPickedOutOfOrderAreTakenUpTheWall()
        ' The picks replace the sample's, so EB is picked again. Rails picked as R1 R3 R2 R4 must
        ' give exactly the same parts, in the same order, as the sample's picks.
        Assert.Equal(Parts(Insert(Eaves)), Parts(Insert(Eaves, "picks R1 R3 R2 R4", "pick EB")))
    End Sub

    <Fact>
    Public Sub ATallWallOfCRailsIsSetOutAtHalfSpanBracedByTheDesignRuleWithPackingPlatesAndSaysEachMessageOnce()
        JointHost.Program.Messages.Clear()
        Dim rule As Object = Insert(TallC)
        Dim p As List(Of String) = Parts(rule)
        ' Assert.Equal on the list demands exactly these three messages, in this order, with none
        ' repeated.
        Assert.Equal({"The bay span is over 15000: the struts are set out at half span.",
                      "No diagonal brace within the angle limits at rail level 1: the brace angle must lie between 27.5 and 47.5 degrees. Change the setting-outs or the brace levels.",
                      "No diagonal brace within the angle limits at rail level 5: the brace angle must lie between 27.5 and 47.5 degrees. Change the setting-outs or the brace levels."}, JointHost.Program.Messages)
        ' A half-span setting-out of 8000 means a bay span of 16000, above the 15000 limit given
        ' in the first message.
        Assert.Equal(8000.0, rule.SettingOut1)
        Assert.Equal(8, Count(p, "StraightBeam role=SRS#6"))
        ' The design rule picks levels 1 and 5, which are the two levels the messages report as
        ' outside the angle limits.
        Assert.Equal("1,5,", rule.DiagonalBraceRailLevels)
        ' Levels without a brace within the angle limits get cleats of the unavailable section.
        Assert.Equal(4, p.Where(Function(s) s.Contains("section=Talvedex Purlin Cleat/MET-Unavailable")).Count())
        Assert.True(rule.IsCSection)
        ' For C rails the rule records which rail's web is flush; here it is Bottom.
        Assert.Equal("Bottom", rule.SideRailFlushWeb)
        ' The bottom rail's lips face the strut above it: a Packer 6 against its web face (y -30.9), bolted countersunk.
        Assert.Contains(p, Function(s) s.StartsWith("StraightBeam role=Cold_Rolled_Strut#1000 section=Talvedex Cleat/Packer 6 from (7900.0,-27.9,-65.0) to (7900.0,-27.9,65.0)"))
        ' The bolt must join the brace, rail R1 and the packer, and change its holes to
        ' countersunk and round.
        Assert.Contains(p, Function(s) s.StartsWith("Bolt role=Bolt#99 8.8 CSK d=12 1x2 pitch 0x70 at (7900.0,-24.9,0.0)") AndAlso s.EndsWith("connects [Cold_Rolled_Tie#200,R1,Cold_Rolled_Strut#1000] changed holes: countersunk,round"))
    End Sub

    <Fact>
    Public Sub SaveAndReopenRebuildsTheSameParts()
        Dim rule As Object = Insert(Vertical)
        Dim before As List(Of String) = Parts(rule)
        ' The reopened joint must rebuild the same parts in the same order.
        Assert.Equal(before, Parts(JointHost.Program.Reopen(rule)))
    End Sub

    <Fact>
    Public Sub TheDialogShowsThePagesWithTheJointsValuesAndTheEavesPageOnlyWithAnEavesBeam()
        ' Title(2) is the third page, which exists only when the sample has an eaves beam.
        Dim pages As RulePageArray = UserPages(Insert(Eaves))
        Assert.Equal("Eaves hanger", pages.Title(2))
        Assert.Equal("SRS", ComboKey(pages(0), "StrutTypeList"))
        pages = UserPages(Insert(Vertical))
        ' The vertical sample has no eaves beam, so it shows just three pages.
        Assert.Equal(3, pages.Count)
        Assert.Equal("Alternate", ComboKey(pages(1), "VerticalRailFixingFaceList"))
    End Sub

    Private Shared Function UserPages(rule As Object) As RulePageArray
        ' Assigning to the function name sets the return value; GetUserPages fills the array it is
        ' given.
        UserPages = New RulePageArray
        rule.GetUserPages(UserPages, New PropertySheetData)
    End Function

    Private Shared Function ComboKey(page As Object, name As String) As String
        ' Find searches the page's whole control tree, and the first control with that name is
        ' taken as the combo, whose stringKey is returned.
        Return DirectCast(CType(page, Control).Controls.Find(name, True)(0), AxASTCONTROLSLib.AxAstComboTableControl).stringKey
    End Function

    <Fact>
    Public Sub TheStrutTypeFollowsTheFixingFaceAndAPJRStrutCarriesThePJRSettings()
        ' SwapFirstType turns two of the six struts on the vertical sample into PJR, and
        ' PJRMaterial applies only to those PJR struts.
        Dim p As List(Of String) = Parts(Insert(Vertical, "set SwapFirstType True", "set PJRMaterial S390"))
        Assert.Equal(4, Count(p, "StraightBeam role=HCS#8"))
        Assert.Equal(2, Count(p, "StraightBeam role=PJR#8"))
        Assert.All(p.Where(Function(s) s.StartsWith("StraightBeam role=PJR#")), Sub(s) Assert.Contains("material=S390", s))
        ' With the Wide fixing face, all six struts are PJR.
        Assert.Equal(6, Count(Parts(Insert(Vertical, "set VerticalRailFixingFace Wide")), "StraightBeam role=PJR#8"))
    End Sub

    <Fact>
    Public Sub ARestraintTypeWithoutAccessoryRowsCancelsTheInsert()
        JointHost.Program.Messages.Clear()
        ' An unknown restraint type finds no accessory rows, so the insert is cancelled with the
        ' database message.
        Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Function() Insert(Eaves, "set SideRailRestraintType XYZ"))
        Assert.Contains("Support database not found for the selected cold rolled members", JointHost.Program.Messages)
    End Sub

    <Theory>
    <MemberData(NameOf(CatalogueMembers), "SideRail", MemberType:=GetType(Models))>
    Public Sub EachRailOfTheCatalogueTakesStrutsOfEachTypeAndBraces(className As String, sectionName As String)
        ' Each catalogue rail must give the same eight SRS struts and four ties as the eaves
        ' sample.
        Dim p As List(Of String) = Parts(Insert(WithMembers(Eaves, className, sectionName)))
        Assert.Equal(8, Count(p, "StraightBeam role=SRS#6"))
        Assert.Equal(4, Count(p, "StraightBeam role=Cold_Rolled_Tie#2"))
        p = Parts(Insert(WithMembers(Vertical, className, sectionName)))
        ' On the vertical sample's default Alternate face, each rail takes two HCS and four PJR
        ' struts.
        Assert.Equal(2, Count(p, "StraightBeam role=HCS"))
        Assert.Equal(4, Count(p, "StraightBeam role=PJR"))
    End Sub

End Class
