''' <summary>
''' Tests the vertical rail at column joint. Struts are built between neighbouring side rails, and
''' up to the eaves beam, with the sample's fixing method: column cleats, rail cleats, the
''' RailCleat3 method or fin plates. Each test inserts a sample with "set", "page" or "pick" lines
''' or a rewritten model, then checks the created parts, typed objects such as Weld and Bolt, or the
''' input bolts. Handing, pick order and the direction the column or rails are drawn are varied.
''' Fallbacks are checked as well: fin plates when rail bolts are missing, and cancelling when a
''' section has no accessories.
''' </summary>
Public Class VRatColumnTests

    <Fact>
    Public Sub InsertBuildsAStrutBetweenNeighbouringRailsAndToTheEavesBeamOnColumnCleats()
        Dim p As List(Of String) = Parts(Insert("vratcolumn-columncleat.model"))
        ' Three struts, with two cleats, two bolts and two holes each, and one weld per strut.
        Assert.Equal(3, Count(p, "StraightBeam role=HCS#5"))
        Assert.Equal(6, Count(p, "StraightBeam role=Cleat#6"))
        Assert.Equal(6, Count(p, "Bolt role=Bolt#1"))
        Assert.Equal(6, Count(p, "Hole role=Hole#11"))
        Assert.Equal(3, Count(p, "Weld role=Weld#9"))
        ' The first part is the lowest strut, from the rail at y 1499.2 to the next at 2999.2.
        Assert.StartsWith("StraightBeam role=HCS#50 section=Talvedex Struts/HCS 50 from (-70.0,1499.2,85.0) to (-70.0,2999.2,85.0)", p(0))
        ' The top strut ends at y 5760, the eaves beam's level.
        Assert.Contains(p, Function(s) s.StartsWith("StraightBeam role=HCS#52 section=Talvedex Struts/HCS 50 from (-70.0,4499.2,85.0) to (-70.0,5760.0,85.0)"))
    End Sub

    <Fact>
    Public Sub FaceEditOnTheFirstPageRebuildsWithWideStruts()
        Dim p As List(Of String) = Parts(Insert("vratcolumn-columncleat.model", "page 1 VerticalRailFixingFaceList Wide"))
        Assert.Equal(3, Count(p, "StraightBeam role=PJR#4"))
        Assert.Equal(0, Count(p, "StraightBeam role=HCS"))
    End Sub

    <Fact>
    Public Sub MethodEditOnTheSecondPageRebuildsWithFinPlates()
        Dim rule As Object = Insert("vratcolumn-columncleat.model", "page 2 FixingMethodList FinPlate")
        Assert.Equal("FinPlate", rule.VRatColumnFixingMethod)
        ' The second page's method edit must reach the rule's property and give two fin plates per
        ' strut.
        Assert.Equal(6, Count(Parts(rule), "Plate role=FinPlate#8"))
    End Sub

    <Fact>
    Public Sub PlateWidthEditOnTheThirdPageRebuildsTheFinPlates()
        Dim p As List(Of String) = Parts(Insert("vratcolumn-finplate.model", "page 3 PlateWidthEdit 120"))
        Assert.Equal(6, Count(p, "Plate role=FinPlate#8"))
        ' Every plate's size text must carry the 120 width before its thickness 8.
        Assert.All(p.Where(Function(s) s.StartsWith("Plate")), Sub(s) Assert.Contains("x120x8 ", s))
    End Sub

    <Fact>
    Public Sub SaveAndReopenRebuildsTheSameParts()
        Dim rule As Object = Insert("vratcolumn-railcleat.model", "set VRatColumnChangeHanding True")
        Dim before As List(Of String) = Parts(rule)
        ' The input bolts are joined into one string before the reopen, so they can be compared
        ' with the bolts afterwards.
        Dim bolts As String = String.Join("|", CType(rule.Joint.InputObjects, AstObjectsArr).OfType(Of Bolt)())
        Assert.Equal(before, Parts(JointHost.Program.Reopen(rule)))
        ' The rail bolts list the slotted holes of this build's cleats only.
        Assert.Equal(bolts, String.Join("|", CType(rule.Joint.InputObjects, AstObjectsArr).OfType(Of Bolt)()))
    End Sub

    <Fact>
    Public Sub OneEavesBeamOnTheLeftServesBothSidesWithRailCleats()
        Dim expected As List(Of String) = Parts(Insert("vratcolumn-railcleat.model"))
        ' The restated picks are the column, the left rails in a shuffled order, the right rails
        ' shuffled, one eaves beam and "pick -". The parts must match the sample's exactly, order
        ' included.
        Assert.Equal(expected, Parts(Insert("vratcolumn-railcleat.model", "pick COL", "picks L3 L1 L2", "picks R2 R1 R3", "pick EB", "pick -")))
    End Sub

    <Fact>
    Public Sub AColumnDrawnTopDownAndPickedAtItsFootBuildsAsOneDrawnBottomUp()
        ' The replacements swap the column's end points, so it runs from y 6000 down to 0, and
        ' they make the column pick name its end.
        Dim file As String = Rewritten("vratcolumn-railcleat.model", "0 0 -246.7 0 6000 -246.7", "0 6000 -246.7 0 0 -246.7", "pick COL", "pick COL end")
        Assert.Equal(Parts(Insert("vratcolumn-railcleat.model")), Parts(Insert(file)))
    End Sub

    <Fact>
    Public Sub FinPlatesAreWeldedToTheColumnWithTheFinPlateWeldSettings()
        Dim rule As Object = Insert("vratcolumn-finplate.model")
        ' The welds are read as typed Weld objects, so their settings are compared directly rather
        ' than through text.
        Dim welds As List(Of Weld) = CType(rule.Joint.CreatedObjects, AstObjectsArr).OfType(Of Weld).ToList()
        Assert.Equal(6, welds.Count)
        Assert.All(welds, Sub(w)
                              Assert.Equal({60.0, 1.0}, {w.SingleLength, w.Continuous})
                              Assert.Equal("FP", w.Text)
                          End Sub)
        ' The fin plate bolts are pairs of two rows by one column, 56 apart.
        Assert.Equal(6, Count(Parts(rule), "Bolt role=Bolt#1 8.8 SET d=12 2x1 pitch 56x0"))
    End Sub

    <Fact>
    Public Sub RailCleatStrutsStandOffTheExistingRailCleatsAndTheEavesStrutIsBoltedToTheEavesBeam()
        Dim p As List(Of String) = Parts(Insert("vratcolumn-railcleat.model"))
        Assert.Equal(3, Count(p, "StraightBeam role=HCS#5"))
        ' The first part is a cleat standing off the existing rail cleat, starting at y 1508.8.
        Assert.Contains("StraightBeam role=Cleat#60 section=Talvedex Cleats/SC 100x6 from (-65.0,1508.8,55.0)", p(0))
        ' The eaves strut's cleat is bolted to EB at y 5760, through two holes in the TEB 17016
        ' eaves beam, 40 apart.
        Assert.Equal(1, Count(p, "Bolt role=Bolt#1 8.8 SET d=12 1x2 pitch 0x40 at (-28.0,5760.0,30.0) axis (0.000,1.000,0.000) site connects [Cleat#622,EB]"))
        Assert.Equal(1, Count(p, "Hole role=Hole#11 round d=14 1x2 pitch 0x40 in TEB 17016"))
    End Sub

    <Fact>
    Public Sub RailsDrawnToTheColumnAxisAndTurnedAboutItStillBuild()
        ' Worked check of the third part's start: the unturned strut at (-24, 85) lies (-24,
        ' 331.7) from the axis. Turned 30 degrees, x = -24 cos 30 + 331.7 sin 30 = 145.1 and z =
        ' 24 sin 30 + 331.7 cos 30 - 246.7 = 52.6.
        Dim p As List(Of String) = Parts(Insert("vratcolumn-railcleat-turned.model"))
        Assert.Equal(3, Count(p, "StraightBeam role=PJR#4"))
        ' The unturned strut at (-24, 85) turned 30 degrees about the column axis at (0, -246.7). The flange checks'
        ' far points lie above the rails, meet no face and so fail: the strut runs to the webs' far faces.
        Assert.StartsWith("StraightBeam role=PJR#40 section=Talvedex Struts/PJR 60 from (145.1,1499.2,52.6) to (145.1,3000.8,52.6)", p(2))
    End Sub

    <Fact>
    Public Sub FinPlateStrutsAreCrankedPastAFlangeTurnedTowardThemAndNotchedAtAnInnerFlangeTurnedTowardThem()
        ' Rails drawn toward the column: the lower rail's outer flange turns up, so the strut's start drops to the web's
        ' underside (1499.2) and is cut flange 33.3 + web 1.6 + gap 10 above it; the upper rail's inner flange turns
        ' down, so the end is notched.
        Dim p As List(Of String) = Parts(Insert("vratcolumn-finplate.model"))
        Assert.StartsWith("StraightBeam role=HCS#50 section=Talvedex Struts/HCS 50 from (-32.0,1499.2,85.0) to (-32.0,2999.2,85.0)", p(0))
        ' 1499.2 + 33.3 + 1.6 + 10 = 1544.1, so the cut plane sits at the sum of flange, web and
        ' gap above the web's underside.
        Assert.Equal("BeamShortening at start of HCS 50: plane (-32.0,1544.1,85.0) normal (0.000,1.000,0.000)", p(1))
        Assert.Equal("BeamMultiContourNotch role=Not_Visible at end of HCS 50: 5 vertices from (-32.0,2999.2,35.0)", p(3))
        ' Rails drawn from the column outward lie the other way round: the crank moves to the upper rail, whose lip
        ' underside is at 2967.5, and the notch to the lower rail.
        p = Parts(Insert("vratcolumn-finplate-rails-outward.model"))
        Assert.StartsWith("StraightBeam role=HCS#50 section=Talvedex Struts/HCS 50 from (-32.0,1500.8,85.0) to (-32.0,3000.8,85.0)", p(0))
        ' 2967.5 - 1.6 - 10 = 2955.9: the same web and gap allowances, taken downward from the
        ' lip's underside.
        Assert.Equal("BeamShortening at end of HCS 50: plane (-32.0,2955.9,85.0) normal (0.000,1.000,0.000)", p(2))
        Assert.Equal("BeamMultiContourNotch role=Not_Visible at start of HCS 50: 5 vertices from (-32.0,1500.8,35.0)", p(3))
        ' In the outward sample, all three struts are notched at their start.
        Assert.Equal(3, Count(p, "BeamMultiContourNotch role=Not_Visible at start"))
        ' Wide-face struts are not notched, whichever the handing.
        Assert.Equal(0, Count(Parts(Insert("vratcolumn-finplate.model", "set VRatColumnChangeHanding True", "set VRatColumnFixingFace Wide")), "BeamMultiContourNotch"))
    End Sub

    <Fact>
    Public Sub RailCleat3TakesTheBoltOfTheOtherSideWhenOnlyOneIsFoundAtARail()
        Dim p As List(Of String) = Parts(Insert("vratcolumn-nobolts.model", "set VRatColumnChangeHanding True", "set VRatColumnFixingMethod RailCleat3"))
        ' Changed handing with RailCleat3 still gives all three struts on the sample without rail
        ' bolts.
        Assert.Equal(3, Count(p, "StraightBeam role=HCS#5"))
        ' Only the upper rails' ends, where the strut meets the web, pass the flange check that RailCleat3 asks for.
        Assert.Equal(2, p.Where(Function(s) s.Contains("section=Talvedex Cleats/SC3 114x6")).Count())
        ' The second part is an SC3 cleat starting at y 2991.2, below the upper rail.
        Assert.StartsWith("StraightBeam role=Cleat#700 section=Talvedex Cleats/SC3 114x6 from (-22.0,2991.2,83.4)", p(1))
        ' A column with rails on one side only: the search has no rail on the other side to look at.
        Assert.Equal(3, Count(Parts(Insert(Rewritten("vratcolumn-railcleat.model", "picks R2 R1 R3", "pick -"), "set VRatColumnFixingMethod RailCleat3")), "StraightBeam role=HCS#5"))
    End Sub

    <Fact>
    Public Sub ChangedHandingBuildsOnTheRightRails()
        ' Changed handing puts the struts at x +70 instead of -70, drawn downward from 2999.2 to
        ' 1499.2, on cleats with the #7 role prefix.
        Dim p As List(Of String) = Parts(Insert("vratcolumn-columncleat.model", "set VRatColumnChangeHanding True"))
        Assert.Equal(3, Count(p, "StraightBeam role=HCS#5"))
        Assert.StartsWith("StraightBeam role=HCS#50 section=Talvedex Struts/HCS 50 from (70.0,2999.2,85.0) to (70.0,1499.2,85.0)", p(0))
        Assert.Equal(6, Count(p, "StraightBeam role=Cleat#7"))
    End Sub

    <Fact>
    Public Sub MissingRailBoltsFallBackToFinPlatesWithTheRulesMessage()
        JointHost.Program.Messages.Clear()
        ' With no rail bolts found, the rule switches its own fixing method to FinPlate, and its
        ' last message says so.
        Dim rule As Object = Insert("vratcolumn-nobolts.model")
        Assert.StartsWith("Existing Rail Cleat bolts are not found", JointHost.Program.Messages.Last())
        Assert.Equal("FinPlate", rule.VRatColumnFixingMethod)
        Assert.Equal(6, Count(Parts(rule), "Plate role=FinPlate#8"))
    End Sub

    <Fact>
    Public Sub RailsWithoutAccessoriesCancelTheRuleNamingTheSection()
        JointHost.Program.Messages.Clear()
        ' WithMembers rewrites the rails to a UB section, for which no accessories exist, so the
        ' insert is cancelled.
        Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Function() Insert(WithMembers("vratcolumn-columncleat.model", "UKB", "UB 203x133x25")))
        Assert.Equal("No cold rolled accessories for the section UB 203x133x25", JointHost.Program.Messages.Last())
    End Sub

    <Theory>
    <MemberData(NameOf(CatalogueMembers), "SideRail", MemberType:=GetType(Models))>
    Public Sub EachRailOfTheCatalogueTakesStrutsOnBothFacesAndCSectionsAreKnownByTheirStandardKey(className As String, sectionName As String)
        Dim rule As Object = Insert(WithMembers("vratcolumn-columncleat.model", className, sectionName))
        Assert.Equal(3, Count(Parts(rule), "StraightBeam role=HCS#5"))
        ' IsCSection must be true exactly when the catalogue class is the Cees class.
        Assert.Equal(className = "Talvedex Cees", rule.IsCSection)
        ' WithMembers is called a second time because Insert deletes each rewritten model after
        ' reading it; with the Wide face, the three struts are PJR.
        Assert.Equal(3, Count(Parts(Insert(WithMembers("vratcolumn-columncleat.model", className, sectionName), "set VRatColumnFixingFace Wide")), "StraightBeam role=PJR#4"))
    End Sub

End Class
