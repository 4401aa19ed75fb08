''' <summary>
''' Tests the roof apex tie joint. Sample models are inserted with "set", "page" or rewritten-member
''' lines, and the created parts are counted and located by line prefix. The tests cover the choice
''' between a tie rod and bolted struts, rows placed at running sums of the setting-outs, mirroring,
''' and existing items that take the place of the setting-out rows. One test also reads the dialog
''' page that ShowDialog returns.
''' </summary>
Public Class RoofApexTieTests

    <Fact>
    Public Sub InsertOnA15DegreeRoofTiesWithARoundLokRodAtMidSpan()
        Dim p As List(Of String) = Parts(Insert("apex-tie-rods.model"))
        Dim rods = Starting(p, "StraightBeam role=Cold_Rolled_Tie")
        Assert.Single(rods)
        ' The rod is symmetric about the apex: its ends lie at y -209.1 and 209.1, both at z 33.8,
        ' at the mid-span x 3000.
        Assert.Contains("from (3000.0,-209.1,33.8) to (3000.0,209.1,33.8)", rods(0))
        Assert.Equal(2, Count(p, "BeamShortening"))
        ' Only holes made in the TZ 20016 members are counted.
        Assert.Equal(2, Starting(p, "Hole").Where(Function(s) s.Contains("in TZ 20016")).Count())
    End Sub

    <Fact>
    Public Sub TheDialogShowsTheJointsValuesAndAnEditRebuildsIt()
        ' The page 1 edit moves the first row to x 1000, and the second stays at 3000; each row
        ' carries two bolts.
        Dim rule As Object = Insert("apex-tie-struts.model", "page 1 SettingOut1Edit 1000")
        Dim bolts = Starting(Parts(rule), "Bolt")
        Assert.Equal(4, bolts.Count)
        Assert.Equal(2, bolts.Where(Function(s) s.Contains("at (1000.0,")).Count())
        Assert.Equal(2, bolts.Where(Function(s) s.Contains("at (3000.0,")).Count())
        ' ShowDialog returns the joint's pages; the first is typed as the apex tie page so its
        ' controls can be read directly.
        Dim page As TalvedexRoofApexTiePage = JointHost.Program.ShowDialog(rule, Nothing).Item(0)
        Assert.Equal("UserDefined", page.RestraintTypeList.stringKey)
        Assert.Equal(3000.0, page.SettingOut4Edit.DoubleValue)
        ' Setting-out 4 is the rest of the span, so it is shown only.
        Assert.False(page.SettingOut4Edit.Enabled)
        ' The mirror option stays editable, unlike setting-out 4.
        Assert.True(page.MirrorApexTieCheck.Enabled)
    End Sub

    <Fact>
    Public Sub SaveAndReopenRebuildsTheSameParts()
        Dim rule As Object = Insert("apex-tie-struts-mirrored.model")
        Dim before As List(Of String) = Parts(rule)
        Assert.Equal(before, Parts(JointHost.Program.Reopen(rule)))
    End Sub

    <Fact>
    Public Sub BoltedStrutsOutsideTheSlopeRangeOrWithNonRestrainedCladding()
        Dim p As List(Of String) = Parts(Insert("apex-tie-struts.model"))
        ' The struts sample builds two struts with four cleats and two welds, and no rod.
        Assert.Equal(2, Count(p, "StraightBeam role=Cold_Rolled_Strut"))
        Assert.Equal(4, Count(p, "StraightBeam role=Cold_Rolled_Acc"))
        Assert.Equal(2, Count(p, "Weld"))
        Assert.Equal(0, Count(p, "StraightBeam role=Cold_Rolled_Tie"))
        ' The rods sample, with NonRestrained cladding, gets one strut instead of its rod.
        p = Parts(Insert("apex-tie-rods.model", "set CladdingType NonRestrained"))
        Assert.Equal(1, Count(p, "StraightBeam role=Cold_Rolled_Strut"))
        Assert.Equal(0, Count(p, "StraightBeam role=Cold_Rolled_Tie"))
    End Sub

    <Fact>
    Public Sub RowsFallAtTheRunningSumsOfThePositiveSettingOuts()
        ' Setting-outs 1200 and 800 give rows at 1200 and 1200 + 800 = 2000, so two rods.
        Dim p As List(Of String) = Parts(Insert("apex-tie-rods.model", "set ApexSystemType UserDefined", "set SettingOut1 1200", "set SettingOut3 800"))
        Dim rods = Starting(p, "StraightBeam role=Cold_Rolled_Tie")
        Assert.Equal(2, rods.Count)
        Assert.Contains("from (1200.0,", rods(0))
        Assert.Contains("from (2000.0,", rods(1))
    End Sub

    <Fact>
    Public Sub MirroringMovesTheCleatsAndStrutsToTheOtherSideOfTheBolts()
        Dim p As List(Of String) = Parts(Insert("apex-tie-struts-mirrored.model"))
        ' Mirrored, the strut starts at x 1990, 10 before the bolt row at 2000, while the cleat
        ' starts at 2050, on the bolt's other side.
        Assert.Contains("from (1990.0,", Starting(p, "StraightBeam role=Cold_Rolled_Strut")(0))
        Assert.Contains("from (2050.0,", Starting(p, "StraightBeam role=Cold_Rolled_Acc")(0))
        Assert.Contains("at (2000.0,", Starting(p, "Bolt")(0))
    End Sub

    <Fact>
    Public Sub ExistingItemsReplaceTheSettingOutRowsWithHolesInsteadOfBolts()
        ' The existing items decide where the struts go, so the struts start at 1558 and 4558
        ' rather than at the setting-out of 1000.
        Dim p As List(Of String) = Parts(Insert("apex-tie-existing.model", "set ApexSystemType UserDefined", "set SettingOut1 1000"))
        Dim struts = Starting(p, "StraightBeam role=Cold_Rolled_Strut")
        Assert.Equal(2, struts.Count)
        Assert.Contains("from (1558.0,", struts(0))
        Assert.Contains("from (4558.0,", struts(1))
        ' The struts are fixed through holes in the existing L 80x60x6 angles, four in all, and no
        ' bolts are made.
        Assert.Equal(4, Starting(p, "Hole").Where(Function(s) s.Contains("in L 80x60x6")).Count())
        Assert.Equal(0, Count(p, "Bolt"))
    End Sub

    <Theory>
    <MemberData(NameOf(CatalogueMembers), "Purlin", MemberType:=GetType(Models))>
    Public Sub EachPurlinOfTheCatalogueTakesRodsAndStruts(className As String, sectionName As String)
        ' WithMembers is called once per insert, because Insert deletes each rewritten model after
        ' reading it.
        Assert.Equal(1, Count(Parts(Insert(WithMembers("apex-tie-rods.model", className, sectionName))), "StraightBeam role=Cold_Rolled_Tie"))
        Assert.Equal(2, Count(Parts(Insert(WithMembers("apex-tie-struts.model", className, sectionName))), "StraightBeam role=Cold_Rolled_Strut"))
    End Sub

End Class
