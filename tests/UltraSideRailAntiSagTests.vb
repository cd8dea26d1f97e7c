Imports System.IO
Imports System.Reflection
Imports AstSTEELAUTOMATIONLib
Imports Xunit

' The wall-bay restraint system, started as the host starts it, on the shipped wall models.
Public Class UltraSideRailAntiSagTests
    ''' <summary>
    ''' Program id that Build hands to ExampleHost.Program.Run, so every test in this class starts
    ''' the same rule through the host's own start-up path.
    ''' </summary>
    Private Const ProgId As String = "JalreVan.UltraSideRailAntiSag"

    ''' <summary>
    ''' Resolves a model by file name under the "models" folder beside the test assembly, so the
    ''' shipped models must be in the build output for any test to find them.
    ''' </summary>
    Private Shared Function Model(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "models", name)
    End Function

    ' A copy of a shipped model with (old, new) text pairs replaced and lines added.
    Private Shared Function Changed(name As String, replacements As String(), ParamArray extraLines As String()) As String
        ' The replacements array is read as flat pairs, with the old text at an even index and the
        ' new text at the next one.
        Dim text = File.ReadAllText(Model(name))
        ' Pairs run in order and String.Replace changes every occurrence, so a later pair sees the
        ' text the earlier ones produced; an empty array copies the model unchanged.
        For i = 0 To replacements.Length - 1 Step 2
            text = text.Replace(replacements(i), replacements(i + 1))
        Next
        ' A GUID in "N" form gives each copy its own name in the temp folder, so tests that edit
        ' the same model never write to one file.
        Dim copy = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".model")
        ' Extra lines are joined with LF and one more LF ends the file; they come after the
        ' model's own text, which lets a test add beams, bolts and set lines without touching the
        ' shipped file.
        File.WriteAllText(copy, text & String.Join(vbLf, extraLines) & vbLf)
        Return copy
    End Function

    ' Builds the joint, closing its message boxes; the printed lines and the boxes' texts.
    Private Shared Function Build(path As String, ByRef lines As String(), Optional ByRef texts As List(Of String) = Nothing) As Joint
        ' Assigned inside the lambda below, so it must be declared before MessageBoxes.Run
        ' executes that action.
        Dim joint As Joint = Nothing
        Dim output As New StringWriter
        ' The boxes' texts come back through the ByRef parameter; a caller that leaves texts out
        ' still has the boxes closed but does not see what they said.
        texts = MessageBoxes.Run(Sub() joint = ExampleHost.Program.Run(ProgId, path, output)).Texts
        ' Splitting on both LF and CRLF with empty entries removed leaves one entry per printed
        ' object, so the prefix filters and counts below never meet blank lines.
        lines = output.ToString().Split({vbLf, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Return joint
    End Function

    ''' <summary>
    ''' Keeps the matching lines in printed order; the array comparisons below rely on that order.
    ''' </summary>
    Private Shared Function Starting(lines As String(), prefix As String) As String()
        Return lines.Where(Function(l) l.StartsWith(prefix)).ToArray()
    End Function

    <Fact>
    Public Sub TubularStrutsEavesHangersAndBracesOnTheShippedWall()
        Dim lines As String() = Nothing
        ' Thirds of the 7000 bay put strut lines at 2333.3 and 4666.7, each running between
        ' neighbouring rails 1800 apart (999.1, 2799.1, 4599.1, 6399.1); TS#93 lines are filtered
        ' out here because they are the eaves hangers checked further down.
        Build(Model("side-wall.model"), lines)
        ' Thirds of the 7000 bay in each of the three bays, bottom to top, whatever order the rails were picked in.
        Assert.Equal({"StraightBeam TS#900 ULT TubularStrut 1F (2333.3,-162,999.1)-(2333.3,-162,2799.1)",
                      "StraightBeam TS#901 ULT TubularStrut 1F (4666.7,-162,999.1)-(4666.7,-162,2799.1)",
                      "StraightBeam TS#910 ULT TubularStrut 1F (2333.3,-162,2799.1)-(2333.3,-162,4599.1)",
                      "StraightBeam TS#911 ULT TubularStrut 1F (4666.7,-162,2799.1)-(4666.7,-162,4599.1)",
                      "StraightBeam TS#920 ULT TubularStrut 1F (2333.3,-162,4599.1)-(2333.3,-162,6399.1)",
                      "StraightBeam TS#921 ULT TubularStrut 1F (4666.7,-162,4599.1)-(4666.7,-162,6399.1)"},
                     Starting(lines, "StraightBeam TS#9").Where(Function(l) Not l.Contains("TS#93")))
        ' The first line's bottom bolt sits at its foot, (2333.3, 999.1), and the hole for its top
        ' end is at the top rail, 6399.1.
        Assert.Contains("Bolt Bolt#7 M12x1 (2333.3,-162,999.1) 8.8 SET SCREW", lines)
        Assert.Contains("Hole Hole D14 (2333.3,-37,6399.1) (2333.3,-162,6399.1)", lines)
        ' Eaves hangers and stiffeners above the top rail.
        Assert.Equal({"StraightBeam TS#930 ULT TubularStrut 1F (2333.3,-162,6399.1)-(2333.3,-162,7660)",
                      "StraightBeam TS#931 ULT TubularStrut 1F (4666.7,-162,6399.1)-(4666.7,-162,7660)"}, Starting(lines, "StraightBeam TS#93"))
        ' Each stiffener is 300 long and centred on its hanger's line: 2483.3 and 2183.3 are 150
        ' either side of 2333.3, at z 7720, above the hangers' top of 7660.
        Assert.Equal({"StraightBeam EavesStiffener#40 ULT EBAC200 (2483.3,-190,7720)-(2183.3,-190,7720)",
                      "StraightBeam EavesStiffener#41 ULT EBAC200 (4816.7,-190,7720)-(4516.7,-190,7720)"}, Starting(lines, "StraightBeam EavesStiffener#"))
        Assert.Contains("Bolt Bolt#8 M12x2 (2333.3,-200,7737) (2333.3,-200,7862) 8.8 SET", lines)
        ' Diagonal braces from the struts to the supports in the braced bay.
        Assert.Equal({"StraightBeam DB#2100 CHS 48.3x3.2 (2283.3,-47,1050.9)-(40,-47,2759.1)",
                      "StraightBeam DB#201 CHS 48.3x3.2 (4716.7,-47,1050.9)-(6960,-47,2759.1)"}, Starting(lines, "StraightBeam DB#"))
        ' Two cleats and two Weld#15 lines, as many as the braces above.
        Assert.Equal(2, Starting(lines, "StraightBeam DBCleat#").Length)
        Assert.Equal(2, Starting(lines, "Weld Weld#15").Length)
    End Sub

    ''' <summary>
    ''' Each row swaps only the strut-type setting in the shipped model, so the wall stays the same
    ''' while the strut section, its name prefix and the end cleat size change; the trailing space
    ''' in each prefix stops a longer section name from matching.
    ''' </summary>
    <Theory>
    <InlineData("SRS", "StraightBeam SRS#1000 ULT SRS 14614 ", "StraightBeam EndCleat#500 L 50x50x5 ")>
    <InlineData("HDS", "StraightBeam SRS#1000 ULT C 14614 ", "StraightBeam EndCleat#500 L 75x75x6 ")>
    <InlineData("VerticalRail", "StraightBeam PCS#1200 ULT VR 17016 ", "StraightBeam EndCleat#500 L 75x75x6 ")>
    Public Sub EachStrutTypeBuildsItsStrutsWithCleats(strutType As String, strut As String, cleat As String)
        Dim lines As String() = Nothing
        Dim joint = Build(Changed("side-wall.model", {"set SideRailStrutType Tubular", "set SideRailStrutType " & strutType}), lines)
        ' Reading the setting back from the rule shows the set line reached the rule before the
        ' build.
        Assert.Equal(strutType, joint.Rule.SideRailStrutType)
        ' Exactly one printed member starts with this section and length, and exactly one cleat
        ' has this size.
        Assert.Single(Starting(lines, strut))
        Assert.Single(Starting(lines, cleat))
        ' Whatever the strut type, a bolt fixes the first line at the bottom rail, at x 2333.3.
        Assert.NotEmpty(Starting(lines, "Bolt Bolt#1 M12x2 (2333.3,-37,999.1)"))
    End Sub

    <Fact>
    Public Sub AWallWithoutAnEavesBeamGetsNoEavesHangersOrStiffeners()
        Dim lines As String() = Nothing
        Build(Model("side-wall-no-eaves.model"), lines)
        ' These are the prefixes the shipped wall produces above its top rail, so empty here means
        ' nothing was built up towards an eaves beam.
        Assert.Empty(Starting(lines, "StraightBeam TS#93"))
        Assert.Empty(Starting(lines, "StraightBeam EavesStiffener#"))
    End Sub

    ''' <summary>
    ''' Reads a non-public instance property of the page by name through reflection and returns it
    ''' as Object, so the tests call stringKey, Value and Enabled on it late-bound; if no such
    ''' property exists, GetProperty returns Nothing and the call fails.
    ''' </summary>
    Private Shared Function PageControl(page As Control, name As String) As Object
        Return page.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(page)
    End Function

    ' The user's pick on a page: a list takes the key and commits it, a box is clicked over to the value;
    ' the control raises its own event.
    Private Shared Sub UserSets(page As Control, control As String, value As Object)
        ' The page property holds a wrapper whose first child is the WinForms control that takes
        ' the user's input; that child's type picks the path below.
        Dim inner As Control = PageControl(page, control).Controls(0)
        If TypeOf inner Is CheckBox Then
            ' A click flips a check box, so the box must start at the other value for one click to
            ' end at the value wanted.
            Assert.NotEqual(value, CType(inner, CheckBox).Checked)
            ' OnClick is protected, so reflection calls it; this raises Click as a mouse click
            ' would, instead of setting Checked directly, so the page's own handlers see a user
            ' change.
            inner.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(inner, {EventArgs.Empty})
        Else
            ' The key is set late-bound on the wrapper, then OnSelectionChangeCommitted is raised,
            ' because a list raises SelectionChangeCommitted only for a user's commit and not for
            ' a value set from code.
            CallByName(PageControl(page, control), "stringKey", CallType.Let, value)
            inner.GetType().GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(inner, {EventArgs.Empty})
        End If
    End Sub

    <Fact>
    Public Sub PagesShowTheJointAndAChangeRebuildsIt()
        Dim lines As String() = Nothing
        Dim joint = Build(Model("side-wall.model"), lines)
        ' GetUserPages fills the array with (title, page) pairs; the indices used below follow the
        ' title order asserted next.
        Dim pages As New RulePageArray
        joint.Rule.GetUserPages(pages, New PropertySheetData)
        Assert.Equal({"Restraint system", "Vertical rails", "Eaves hanger", "Diagonal braces"}, pages.Pages.Select(Function(p) p.Key))
        ' On a wall with an eaves beam, the restraint page is at index 0 and the hanger page at
        ' index 2; the no-eaves wall at the end of this test has a different order.
        Dim restraint = pages.Pages(0).Value, hanger = pages.Pages(2).Value
        Assert.Equal("Tubular", PageControl(restraint, "StrutTypeList").stringKey)
        Assert.True(PageControl(hanger, "SupportHangerCheck").Value)
        Dim face = PageControl(pages.Pages(1).Value, "FixingFaceList")
        Assert.Equal("Wide", face.stringKey)
        Assert.False(face.Enabled)
        ' The closed level list shows its levels in a header that paints its text under Mono.
        Dim levels = CType(PageControl(pages.Pages(3).Value, "DbRailLevelsList"), Control)
        Assert.Equal("1", levels.Controls.OfType(Of TextBox)().Single().Text)

        ' Unchecking the hanger box runs inside MessageBoxes.Run so any box the rebuild raises is
        ' closed; CreatedObjects is read again afterwards because the change rebuilds the joint.
        MessageBoxes.Run(Sub() UserSets(hanger, "SupportHangerCheck", False))
        Dim rebuilt = joint.CreatedObjects.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
        Assert.False(joint.Rule.SideRailSupportHanger)
        Assert.Empty(Starting(rebuilt, "StraightBeam TS#93"))
        ' The six struts between the rails stay; only the TS#93 hangers above the top rail go.
        Assert.Equal(6, Starting(rebuilt, "StraightBeam TS#9").Length)

        MessageBoxes.Run(Sub() UserSets(restraint, "StrutTypeList", "SRS"))
        rebuilt = joint.CreatedObjects.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
        ' Two lines in each of the three gaps, now built as SRS members.
        Assert.Equal(6, Starting(rebuilt, "StraightBeam SRS#10").Length)

        joint = Build(Model("side-wall-no-eaves.model"), lines)
        pages = New RulePageArray
        joint.Rule.GetUserPages(pages, New PropertySheetData)
        ' Without an eaves beam there is no "Eaves hanger" page, so the diagonal-brace page moves
        ' up to index 2.
        Assert.Equal({"Restraint system", "Vertical rails", "Diagonal braces"}, pages.Pages.Select(Function(p) p.Key))
    End Sub

    ' A mixed face alternates vertical rails and PCRs; each line hangs from the eaves beam.
    <Fact>
    Public Sub MixedFaceVerticalRailsHangFromTheEavesOnEveryLine()
        Dim lines As String() = Nothing, texts As List(Of String) = Nothing
        ' Four setting outs of 1750 divide the 7000 bay into strut lines at 1750, 3500 and 5250.
        Build(Changed("side-wall.model", {"set SideRailStrutType Tubular", "set SideRailStrutType VerticalRail"}, "set VerticalRailFixingFace Mixed",
                      "set SideRailSystemType UserDefined", "set SettingOut1 1750", "set SettingOut2 1750", "set SettingOut3 1750", "set SettingOut4 1750",
                      "set DiagonalBraceRailLevels 0"), lines, texts)
        ' No message box was raised, so this combination of settings is accepted as given.
        Assert.Empty(texts)
        ' The filter keeps only members that run down from z 7700 to the top rail at 6399.1; they
        ' appear in line order, PCR, VR, PCR.
        Assert.Equal({"StraightBeam PCR#1330 ULT C 14614 (1750,-200,7700)-(1750,-200,6399.1)",
                      "StraightBeam VR#1131 ULT VR 14614 (3534,-200,7700)-(3534,-200,6399.1)",
                      "StraightBeam PCR#1332 ULT C 14614 (5250,-200,7700)-(5250,-200,6399.1)"},
                     lines.Where(Function(l) l.Contains(",-200,7700)-(")))
    End Sub

    ' Factory-assembled vertical-rail cleats are welded to the rail in the shop.
    <Fact>
    Public Sub FactoryAssembledVerticalRailCleatsAreShopWelded()
        Dim lines As String() = Nothing
        Dim joint = Build(Changed("side-wall.model", {"set SideRailStrutType Tubular", "set SideRailStrutType VerticalRail"}, "set FactoryAssembledVRCleats True"), lines)
        Dim welds = joint.CreatedObjects.OfType(Of Weld)().ToArray()
        ' Eight created welds, and Assert.All fails on the first one not set to shop assembly.
        Assert.Equal(8, welds.Length)
        Assert.All(welds, Sub(w) Assert.Equal(eAssembleLocation.AS_SHOP_ASSEMBLY, w.AssemblyLocation))
    End Sub

    ' Non-standard rail cleats: each brace ends at its side's cleat bolt and clears that cleat's thickness.
    ' Countersunk bolts of grade 10.9: the eaves-brace bolts' holes in the eaves beam are sunk.
    <Fact>
    Public Sub BracesClearTheRailCleatOfTheirOwnSide()
        Dim lines As String() = Nothing
        ' The two added cleats differ in thickness, 6 at x 0 and 8 at x 7000; their bolts sit at x
        ' 33 and 6940, and 6940 is also 60 from the 7000 end, matching BoltPositionXRight.
        Build(Changed("side-wall.model", {}, "beam CL1 Cleat ""FL 60x6"" 0 0 2796.1 0 -150 2796.1 0 0 1",
                      "beam CL2 Cleat ""FL 100x8"" 7000 0 2795.1 7000 -150 2795.1 0 0 1",
                      "bolt B1 12 33 -60 2799.1 0 0 1 CL1 R2", "bolt B2 12 6940 -60 2799.1 0 0 1 CL2 R2",
                      "set SideDiagonalBraceTopFixingLeft RailCleatNonStandard", "set SideDiagonalBraceTopFixingRight RailCleatNonStandard",
                      "set SideDiagonalBraceBoltPositionXRight 60", "set CounterSunkBolts True", "set BoltsGrade 10.9"), lines)
        ' Each brace now ends at its own side's bolt x and drops by that side's cleat thickness:
        ' 2799.1 - 40 - 6 = 2753.1 on the left and 2799.1 - 40 - 8 = 2751.1 on the right, compared
        ' with 2759.1 for standard cleats.
        Assert.Equal({"StraightBeam DB#2100 CHS 48.3x3.2 (2283.3,-47,1050.9)-(33,-47,2753.1)",
                      "StraightBeam DB#201 CHS 48.3x3.2 (4716.7,-47,1050.9)-(6940,-47,2751.1)"}, Starting(lines, "StraightBeam DB#"))
        ' With grade 10.9 and countersinking on, the eaves bolt line shows the grade, CSK, and the
        ' member its hole is sunk in.
        Assert.Contains("Bolt Bolt#8 M12x2 (2333.3,-200,7737) (2333.3,-200,7862) 10.9 CSK sunk in EB", lines)
    End Sub

    ' Standard system: screw fixing splits the bay in thirds up to 10000, other fixings in quarters
    ' from 7500 and in halves, with a message, beyond 10000.
    <Theory>
    <InlineData(8000, "ScrewFix", 8000 / 3, 8000 / 3, 8000 / 3, 0.0, "")>
    <InlineData(8000, "ClipFix", 2000.0, 2000.0, 2000.0, 2000.0, "")>
    <InlineData(10500, "ClipFix", 5250.0, 5250.0, 0.0, 0.0, "The bay span is beyond the standard range, so the bay is split in two halves.")>
    Public Sub StandardSettingOutsFollowTheBaySpan(span As Integer, fixing As String, s1 As Double, s2 As Double, s3 As Double, s4 As Double, message As String)
        Dim lines As String() = Nothing, texts As List(Of String) = Nothing
        ' The replacements change the 7000 bay span and the matching 7300 to span and span + 300,
        ' for example 8000 and 8300; CStr turns the Integer into the text the model uses.
        Dim joint = Build(Changed("side-wall.model", {"7000 151.7", span & " 151.7", "7300", CStr(span + 300)},
                                  "set SideRailCladdingFixingType " & fixing), lines, texts)
        Dim rule = joint.Rule
        Assert.Equal(fixing, rule.SideRailCladdingFixingType)
        ' Setting outs are compared with Tolerance, so 8000 / 3 = 2666.67 need not match to the
        ' last digit; setting outs the rule does not use are expected to be 0.
        Assert.Equal({s1, s2, s3, s4}, {rule.SettingOut1, rule.SettingOut2, rule.SettingOut3, rule.SettingOut4}.Select(Function(v) CDbl(v)), New Tolerance)
        ' An empty message means the row expects no particular box, and texts is then not checked.
        If message <> "" Then Assert.Contains(message, texts)
    End Sub

    ' HDS struts on a standard clip-fixed wall: no segment past 2500, so the 10500 bay split in halves
    ' is respaced to four lines, each braced in the braced bay.
    <Fact>
    Public Sub HdsStrutsOnAClipFixedWallAreRespacedToSegmentsOf2500()
        Dim lines As String() = Nothing, texts As List(Of String) = Nothing
        Build(Changed("side-wall.model", {"7000 151.7", "10500 151.7", "7300", "10800", "set SideRailStrutType Tubular", "set SideRailStrutType HDS"},
                      "set SideRailCladdingFixingType ClipFix"), lines, texts)
        ' Exactly one box appears, the half-split message; the respacing adds no box of its own.
        Assert.Equal({"The bay span is beyond the standard range, so the bay is split in two halves."}, texts)
        ' Twelve SRS members are four lines in each of three gaps, and the four braces are one per
        ' line in the braced bay.
        Assert.Equal(12, Starting(lines, "StraightBeam SRS#10").Length)
        Assert.Equal(4, Starting(lines, "StraightBeam DB#").Length)
    End Sub

    ' Rails more than 2500 apart are past the table's bands: a warning, then the struts of band "None".
    <Fact>
    Public Sub RailsMoreThan2500ApartWarnAndGetTheirStruts()
        Dim lines As String() = Nothing, texts As List(Of String) = Nothing
        ' Picking only R1 and R3 gives the wall a single gap, between those two rails.
        Build(Changed("side-wall-no-eaves.model", {"pick R3 R1 R4 R2", "pick R1 R3"}), lines, texts)
        Assert.Equal({"The gap between side rails ""1"" and ""2"" exceeds 2500 mm."}, texts)
        ' That one gap still gets two strut lines.
        Assert.Equal(2, Starting(lines, "StraightBeam TS#").Length)
    End Sub

    <Fact>
    Public Sub ClipFixingFallsBackToScrewFixingOnRailsThinnerThan1_8()
        Dim lines As String() = Nothing, texts As List(Of String) = Nothing
        ' Replacing the 20218 rail section with 17016 makes the rails thinner than 1.8, while clip
        ' fixing is requested.
        Dim joint = Build(Changed("side-wall-no-eaves.model", {"ULT C 20218", "ULT C 17016"}, "set SideRailCladdingFixingType ClipFix"), lines, texts)
        Assert.Equal("ScrewFix", joint.Rule.SideRailCladdingFixingType)
        Assert.Contains("The side rails are thinner than 1.8 mm, too thin for clip fixing; screw fixing is used.", texts)
        ' Screw fixing's thirds give two lines in each of three gaps, which makes six struts.
        Assert.Equal(6, Starting(lines, "StraightBeam TS#9").Length)
    End Sub

    ' Tubular struts, light screw-fixed cladding, 7000 bay: a brace group may cover 8000 of wall.
    <Fact>
    Public Sub DesignRuleBracesTheBottomBayAndEveryBayPastTheHeightLimit()
        Dim lines As String() = Nothing
        ' Four more rails, R5 to R8, continue the 1800 spacing at z = 1000 + 1800 × (i - 1): R5 at
        ' 8200 up to R8 at 13600.
        Dim extraRails = Enumerable.Range(5, 4).Select(Function(i) $"beam R{i} SideRail ""ULT C 20218"" -300 -100 {1000 + 1800 * (i - 1)} 7300 -100 {1000 + 1800 * (i - 1)} 0 1 0").ToArray()
        ' The old pick line is replaced by the new beam lines followed by a pick of all eight
        ' rails, and the 8000 after "0 151.7" becomes 16000.
        Dim joint = Build(Changed("side-wall-no-eaves.model", {"pick R3 R1 R4 R2", String.Join(vbLf, extraRails) & vbLf & "pick R3 R1 R4 R2 R5 R6 R7 R8",
                                                               "0 151.7 8000", "0 151.7 16000"}, "set DiagonalBraceUseDesingRule True"), lines)
        Assert.Equal("1,5,", joint.Rule.DiagonalBraceRailLevels)
        ' Only the first two words of each brace line, its type and name, are compared, so
        ' coordinates are not checked here.
        Assert.Equal({"StraightBeam DB#2100", "StraightBeam DB#201", "StraightBeam DB#2140", "StraightBeam DB#241"},
                     Starting(lines, "StraightBeam DB#").Select(Function(l) String.Join(" ", l.Split(" "c).Take(2))))

        ' With an eaves hanger the tubular wall under 10000 needs no brace.
        joint = Build(Changed("side-wall.model", {}, "set DiagonalBraceUseDesingRule True"), lines)
        ' With the shipped wall's eaves hanger, the design rule leaves the level list empty and
        ' builds no brace.
        Assert.Equal("", joint.Rule.DiagonalBraceRailLevels)
        Assert.Empty(Starting(lines, "StraightBeam DB#"))
    End Sub

    ' A brace flatter than the minimum angle gets its bay one more strut line, evenly spaced; one
    ' steeper than the maximum is drawn as unavailable and the user is told.
    <Fact>
    Public Sub TooFlatBracesRespaceTheirBayOrAreReported()
        Dim lines As String() = Nothing, texts As List(Of String) = Nothing
        Build(Changed("side-wall.model", {}, "set MinAngleOfDiagonalBrace 45"), lines, texts)
        ' A 45 degree minimum makes bay 1's braces too flat, so its gap gets three lines at 1750,
        ' 3500 and 5250, a quarter of 7000 apart; only the last space-separated field, the end
        ' points, is compared.
        Assert.Equal({"(1750,-162,999.1)-(1750,-162,2799.1)", "(3500,-162,999.1)-(3500,-162,2799.1)", "(5250,-162,999.1)-(5250,-162,2799.1)"},
                     Starting(lines, "StraightBeam TS#90").Select(Function(l) l.Split(" "c).Last()))
        ' The second gap keeps its two lines.
        Assert.Equal(2, Starting(lines, "StraightBeam TS#91").Length)
        Assert.Empty(texts)
        ' A respaced top bay's eaves hangers stand on its lines.
        Build(Changed("side-wall.model", {}, "set MinAngleOfDiagonalBrace 45", "set DiagonalBraceRailLevels 3"), lines, texts)
        ' With the braces moved to level 3, the top bay is respaced instead, and its three hangers
        ' rise from those same x positions to 7660.
        Assert.Equal({"(1750,-162,6399.1)-(1750,-162,7660)", "(3500,-162,6399.1)-(3500,-162,7660)", "(5250,-162,6399.1)-(5250,-162,7660)"},
                     Starting(lines, "StraightBeam TS#93").Select(Function(l) l.Split(" "c).Last()))

        ' A 35 degree maximum does not add lines: bay 1 keeps two struts, the user gets one box,
        ' and the brace is printed with an unavailable section.
        Build(Changed("side-wall.model", {}, "set MaxAngleOfDiagonalBrace 35"), lines, texts)
        Assert.Equal(2, Starting(lines, "StraightBeam TS#90").Length)
        Assert.Equal({"The diagonal braces of bay 1 could not all be placed: a brace must rise at least 30 degrees and at most 35 degrees."}, texts)
        Assert.NotEmpty(Starting(lines, "StraightBeam DB#2100 ULT-Unavailable"))
    End Sub

    Private Class Tolerance
        Implements IEqualityComparer(Of Double)
        ''' <summary>
        ''' Two doubles count as equal when they differ by less than 0.01.
        ''' </summary>
        Public Function Same(a As Double, b As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(a - b) < 0.01
        End Function
        ''' <summary>
        ''' Every value hashes to 0, so any hash-based comparison falls back to Same; a real hash
        ''' could separate values that Same treats as equal.
        ''' </summary>
        Public Function Hash(v As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            Return 0
        End Function
    End Class
End Class
