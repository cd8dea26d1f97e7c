Imports System.IO
Imports AstSTEELAUTOMATIONLib
Imports ExampleHost
Imports Xunit

Public Class UltraRoofApexTieTests
    Private Const ProgId As String = "JalreVan.UltraRoofApexTie"

    ''' <summary>
    ''' Starts a joint from the model file. When a change is given, it is applied to the rule only
    ''' after Start has made that rule, and UpdateDrivenConstruction then rebuilds the joint so the
    ''' new settings show in the created objects.
    ''' </summary>
    Private Shared Function Build(model As String, Optional change As Action(Of Object) = Nothing) As String()
        Dim joint = Program.Start(ProgId, model)
        If change IsNot Nothing Then
            change(joint.Rule)
            joint.UpdateDrivenConstruction()
        End If
        Return Printed(joint)
    End Function

    ''' <summary>
    ''' Tests compare these strings exactly, in creation order, so any change to how an object
    ''' prints its coordinates changes every expected line.
    ''' </summary>
    Private Shared Function Printed(joint As Joint) As String()
        Return joint.CreatedObjects.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    Private Shared Function Beams(lines As String()) As IEnumerable(Of String)
        Return lines.Where(Function(l) l.StartsWith("StraightBeam"))
    End Function

    ' The two apex purlins of a duo-pitch roof: width along X, webs square to slopes of the given degrees.
    Private Shared Function Roof(width As Double, slope As Double, ParamArray lines() As String) As String
        ' Purlin P1 lies at y = -200 and P2 at y = 200, both running from x = 0 to width; their
        ' last three numbers are mirror images in Y. For a slope of 10, s is about 0.174 and c
        ' about 0.985, giving (0,-0.174,0.985) for P1 and (0,0.174,0.985) for P2.
        Dim s = Math.Sin(slope * Math.PI / 180), c = Math.Cos(slope * Math.PI / 180)
        Dim path = IO.Path.GetTempFileName()
        ' Invariant formatting keeps a '.' decimal point whatever the test machine's culture is.
        ' The extra lines come after both beams, so picks and sets can name P1 and P2.
        File.WriteAllLines(path, {FormattableString.Invariant($"beam P1 Purlin ""ULT Z 20218"" 0 -200 0 {width} -200 0 0 {-s} {c}"),
                                  FormattableString.Invariant($"beam P2 Purlin ""ULT Z 20218"" 0 200 0 {width} 200 0 0 {s} {c}")}.Concat(lines))
        Return path
    End Function

    <Fact>
    Public Sub StandardArrangementTiesThePurlinsInThirds()
        ' The two ties sit 3000 apart along X, which is what splitting the width into thirds gives
        ' for this model.
        Dim lines = Build("models/roof-apex.model")
        Assert.Equal({"StraightBeam AT#10 ULT PurlinTie (2980,-189.9,-62.2)-(2980,189.9,-62.2)",
                      "StraightBeam AT#11 ULT PurlinTie (5980,-189.9,-62.2)-(5980,189.9,-62.2)"},
                     Beams(lines))
        ' Each tie gets a hole at one end, in the purlin on that end's side: negative y for the
        ' first tie, positive y for the second.
        Assert.Contains("Hole Hole#1 D14 (2980,-189.9,-62.2) (2980,-211.7,60.9)", lines)
        Assert.Contains("Hole Hole#1 D14 (5980,189.9,-62.2) (5980,211.7,60.9)", lines)
        Assert.Equal(4, lines.Count(Function(l) l.StartsWith("BeamMultiContourNotch")))
    End Sub

    <Fact>
    Public Sub CladdingChoosesTheBuildType()
        ' Non-restraining cladding: an angle strut bolted to a cleat on each purlin, per row.
        Dim angle = Build("models/roof-apex.model", Sub(rule) rule.CladdingType = "NonRestrained")
        ' Three rows of twelve printed objects each. Per row that includes one angle strut, two
        ' cleats and six bolts, as the next counts check.
        Assert.Equal(3 * 12, angle.Length)
        Assert.Equal(3, angle.Count(Function(l) l.StartsWith("StraightBeam AS#2") AndAlso l.Contains("L 50x50x5")))
        Assert.Equal(6, angle.Count(Function(l) l.StartsWith("StraightBeam ASC#") AndAlso l.Contains("L 75x75x6")))
        Assert.Equal(18, angle.Count(Function(l) l.StartsWith("Bolt Bolt#5")))
        Assert.Contains("Weld Weld#6 a6 (2300,-199.2,35.8)", angle)
        ' The angle struts carry the user's others text.
        Dim joint = Program.Start(ProgId, Roof(9000, 10, "pick P1", "pick P2", "set CladdingType NonRestrained", "set ApexStrutOthers Site"))
        Assert.Equal(3, joint.CreatedObjects.OfType(Of StraightBeam)().Count(Function(b) b.Note = "Site"))
        ' Tiled steel deck: a tie between two stiffener cleats, mitred and welded.
        Dim trc = Build("models/roof-apex.model", Sub(rule) rule.CladdingType = "TiledSteelDeck")
        ' The tie's ends at ±129.1 lie inside the purlins' ±189.9 because it runs between the
        ' stiffener cleats rather than purlin to purlin.
        Assert.Contains("StraightBeam AT#10 L 50x50x5 (2980,-129.1,-51.5)-(2980,129.1,-51.5)", trc)
        Assert.Contains("BeamShortening AT#10 end (2980,129.1,-51.5)n(0,-1,0.1)", trc)
        Assert.Equal(2, trc.Count(Function(l) l.StartsWith("Weld")))
    End Sub

    <Fact>
    Public Sub ExistingTiesSetTheRowsAndTheGaugeLine()
        Dim joint = Program.Start(ProgId, "models/roof-apex-existing.model")
        Dim lines = Printed(joint)
        ' Existing ties in the model switch the cladding fixing to hook bolts, and the tie build
        ' then adds no holes.
        Assert.Equal("HookBolts", joint.Rule.CladdingFixing)
        Assert.Equal({"StraightBeam AT#10 ULT TubularStrut 1F (2250,-227,55.8)-(2250,227,55.8)",
                      "StraightBeam AT#11 ULT TubularStrut 1F (6750,-227,55.8)-(6750,227,55.8)"},
                     Beams(lines))
        Assert.DoesNotContain(lines, Function(l) l.StartsWith("Hole"))
        ' Angle struts along existing ties get holes in their cleats, not bolts into the purlins.
        Dim angle = Build("models/roof-apex-existing.model", Sub(rule) rule.CladdingType = "NonRestrained")
        ' With existing ties, the holes go into the angle struts' cleats, so four holes and eight
        ' bolts are expected.
        Assert.Equal(4, angle.Count(Function(l) l.StartsWith("Hole Hole#1")))
        Assert.Equal(8, angle.Count(Function(l) l.StartsWith("Bolt")))
    End Sub

    <Fact>
    Public Sub PageShowsTheJointAndRebuildsItOnAChange()
        Dim joint = Program.Start(ProgId, "models/roof-apex-userdefined.model")
        Using sheet = Program.CreateSheet(joint)
            ' The sheet's first control is its TabControl; the first page's first control holds
            ' the named edits and lists.
            Dim page = CType(sheet.Controls(0), TabControl).TabPages(0).Controls(0)
            Dim edit = Function(name As String) CType(page.Controls(name), AxASTCONTROLSLib.AxAstUnitControl)
            Assert.Equal("UserDefined", CType(page.Controls("TypeList"), AxASTCONTROLSLib.AxAstComboTableControl).stringKey)
            Assert.Equal(3000.0, edit("SettingOut2Edit").DoubleValue)
            ' Setting out 3 is worked out from the others, so it cannot be edited.
            Assert.False(edit("SettingOut3Edit").Enabled)
            ' User-defined: the third distance is the rest of the width.
            edit("SettingOut1Edit").DoubleValue = 2500
            ' The model is 9000 wide, so with 2500 and 3000 set the rest is 9000 - 2500 - 3000 =
            ' 3500. The tie then stands 20 short of its setting out, at 2480, just as 3000 gives
            ' 2980 above.
            Assert.Equal(3500.0, edit("SettingOut3Edit").DoubleValue)
            Assert.Equal("StraightBeam AT#10 ULT PurlinTie (2480,-189.9,-62.2)-(2480,189.9,-62.2)", joint.CreatedObjects(0).ToString())
        End Using
        ' Picking "User defined" after Standard fifths clears the fourth and fifth distances: the rows stay on the purlins.
        joint = Program.Start(ProgId, Roof(11000, 15, "pick P1", "pick P2", "set CladdingType NonRestrained"))
        Using sheet = Program.CreateSheet(joint)
            Dim list = CType(CType(sheet.Controls(0), TabControl).TabPages(0).Controls(0).Controls("TypeList").Controls(0), ComboBox)
            list.SelectedIndex = list.Items.IndexOf("User defined")
            ' WinForms raises SelectionChangeCommitted only for user actions, not when
            ' SelectedIndex is set in code, so the handler is invoked through reflection.
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
            Assert.Equal({0.0, 0.0}, {joint.Rule.SettingOut4, joint.Rule.SettingOut5}.Select(Function(v) CDbl(v)))
            ' Val reads the start point's x from the text after the first '(' and stops at the
            ' comma.
            Assert.All(Beams(Printed(joint)), Sub(l) Assert.InRange(Val(l.Split("("c)(1)), 0, 11000))
        End Using
    End Sub

    <Theory>
    <InlineData("Restrained", 2, 4000, 0, 0, 0, 0, 0)>
    <InlineData("Restrained", 2, 6000, 3000, 3000, 0, 0, 0)>
    <InlineData("Restrained", 10, 9000, 3000, 3000, 3000, 0, 0)>
    <InlineData("Restrained", 40, 9600, 2400, 2400, 2400, 2400, 0)>
    <InlineData("TiledSteelDeck", 40, 6000, 3000, 3000, 0, 0, 0)>
    <InlineData("NonRestrained", 10, 7000, 2333.3, 2333.3, 2333.3, 0, 0)>
    <InlineData("NonRestrained", 10, 12000, 2400, 2400, 2400, 2400, 2400)>
    Public Sub StandardSettingOutFollowsCladdingSlopeAndWidth(cladding As String, slope As Double, width As Double,
                                                              s1 As Double, s2 As Double, s3 As Double, s4 As Double, s5 As Double)
        Dim rule = Program.Start(ProgId, Roof(width, slope, "pick P1", "pick P2", "set CladdingType " & cladding)).Rule
        ' The expected distances add up to the width, for example 5 × 2400 = 12000 and 3 × 2333.3
        ' ≈ 7000. A 4000 wide restrained roof gets no rows at all, so every distance is 0.
        Assert.Equal({s1, s2, s3, s4, s5}, {rule.SettingOut1, rule.SettingOut2, rule.SettingOut3, rule.SettingOut4, rule.SettingOut5}.Select(Function(v) Math.Round(CDbl(v), 1)))
    End Sub

    <Fact>
    Public Sub CancelledPickCancelsWithoutAMessage()
        ' With only P1 picked the second pick is cancelled, and the rule must throw
        ' CancelRuleException without showing any message box.
        Dim boxes = MessageBoxes.Run(Sub() Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Sub() Program.Start(ProgId, Roof(9000, 10, "pick P1"))))
        Assert.Empty(boxes.Texts)
    End Sub
End Class
