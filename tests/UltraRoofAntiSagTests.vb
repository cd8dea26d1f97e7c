Imports System.IO
Imports AstSTEELAUTOMATIONLib
Imports ExampleHost
Imports Xunit

Public Class UltraRoofAntiSagTests
    Private Const ProgId As String = "JalreVan.UltraRoofAntiSag"

    Private Shared Function Printed(joint As Joint) As String()
        Return joint.CreatedObjects.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    Private Shared Function Rebuild(joint As Joint, change As Action(Of Object)) As String()
        change(joint.Rule)
        joint.UpdateDrivenConstruction()
        Return Printed(joint)
    End Function

    ' A shipped model with the second rafter (and the purlins' and eaves beams' far ends) moved to
    ' span, turned about the eaves line (world X) by turn degrees and extra lines added, as a
    ' temporary file.
    Private Shared Function Changed(name As String, span As Double, turn As Double, ParamArray extra() As String) As String
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Dim c = Math.Cos(turn * Math.PI / 180), s = Math.Sin(turn * Math.PI / 180)
        Dim lines = File.ReadAllText("models/" & name).Replace(" 7000 ", " " & span & " ").Replace("7300 ", span + 300 & " ").Split(vbLf(0)).ToList()
        For i = 0 To lines.Count - 1
            Dim f = lines(i).Split(" "c)
            Dim at = If(f(0) = "bolt", 3, If(f(0) = "beam", Array.FindIndex(f, Function(t) t.EndsWith("""")) + 1, f.Length))
            For k = at To Math.Min(at + 6, f.Length - 3) Step 3
                Dim y = Double.Parse(f(k + 1), inv), z = Double.Parse(f(k + 2), inv)
                f(k + 1) = (y * c - z * s).ToString(inv) : f(k + 2) = (y * s + z * c).ToString(inv)
            Next
            lines(i) = String.Join(" ", f)
        Next
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllLines(path, lines.Concat(extra))
        Return path
    End Function

    ' Role and section of each new beam, in the order built.
    Private Shared Function Beams(lines As String()) As String()
        Return lines.Where(Function(l) l.StartsWith("StraightBeam")).Select(Function(l) String.Join(" ", l.Split(" "c).Skip(1).Take(l.Split(" "c).Length - 2))).ToArray()
    End Function

    <Fact>
    Public Sub StandardLayoutTiesTheBaysStrutsAndBracesTheBracedOne()
        Dim joint = Program.Start(ProgId, "models/roof-bay.model")
        Dim lines = Printed(joint)
        Assert.Equal("ROOF_PURLINTIE", CStr(joint.Rule.MainStrutType))
        ' One row at mid-span: tubular struts beside the braced second bay, an SRS with its two
        ' cleats in it, a notched purlin tie in the last bay.
        Assert.Equal({"PT#5200 ULT TubularStrut 1F", "SRSCleat#810 L 50x50x5", "SRSCleat#8100 L 50x50x5", "SRS#110 ULT SRS 14614",
                      "PT#5220 ULT TubularStrut 1F", "PT#4230 ULT PurlinTie"}, Beams(lines).Take(6))
        Assert.All(lines.Where(Function(l) l.StartsWith("StraightBeam PT#") OrElse l.StartsWith("StraightBeam SRS#")), Sub(l) Assert.Contains("(3500,", l))
        Assert.Equal(2, lines.Count(Function(l) l.StartsWith("Bolt Bolt#1 ")))
        Assert.Equal(2, lines.Count(Function(l) l.StartsWith("Bolt Bolt#2 M12x1 ")))
        Assert.Equal(2, lines.Count(Function(l) l.StartsWith("BeamMultiContourNotch Not_Visible PT#4230")))
        ' The tie is trimmed at its notch's near edge, so it keeps the hook tab.
        Assert.Contains("BeamShortening PT#4230 start (3500,5500.2,1023.1)n(0,1,0.2)", lines)
        Assert.Contains("Hole Hole D14 (3500,7280.3,1320.9) (3500,7258.6,1444)", lines)
        ' Eaves braces without picked cleats get new web bolts; the diagonal braces run from the braced bay to the rafters.
        Assert.Equal(4, lines.Count(Function(l) l.StartsWith("Bolt Bolt#4 ")))
        Assert.Contains("StraightBeam DB#910 L 50x50x5 (3500,1990.2,351)-(0,3741.4,659.7)", lines)
        Assert.Contains("StraightBeam DB#9100 L 50x50x5 (3500,1990.2,351)-(7000,3741.4,659.7)", lines)
        Assert.Contains("Bolt Bolt#3 M12x1 (0,3741.4,659.7) 8.8 SET", lines)
        Assert.Contains("Bolt Bolt#3 M12x1 (7000,3741.4,659.7) 8.8 SET", lines)
        ' The ridge eaves braces' holes go into the last purlin, at its other gauge line.
        Dim ridgeHoles = joint.CreatedObjects.OfType(Of Hole)().Where(Function(h) h.ToString().EndsWith(",7260.4,1444.4)")).ToArray()
        Assert.Equal(2, ridgeHoles.Length)
        Assert.All(ridgeHoles, Sub(h) Assert.Same(joint.Rule.Purlins(4), h.Beam))
        Assert.Single(CType(joint.Rule.Rafter1.GetConnectedObjects(), IEnumerable))
        Assert.Equal("2,", CStr(joint.Rule.DiagonalBracePurlinLevels))
    End Sub

    <Fact>
    Public Sub EavesAndRidgeBracesStandAtThePickedCleats()
        Dim joint = Program.Start(ProgId, "models/roof-bay-cleats.model")
        Dim lines = Printed(joint)
        Assert.Equal("UserDefined", CStr(joint.Rule.EavesBraceSystemType))
        Assert.Equal(2358.0, CDbl(joint.Rule.EavesBraceSettingOut1), 1)
        Assert.Equal(2334.0, CDbl(joint.Rule.EavesBraceSettingOut2), 1)
        Assert.Equal({"EB#540 L 50x50x5 (2312,-62.3,-100.5)-(2312,168,194.1)", "EB#541 L 50x50x5 (4646,-62.3,-100.5)-(4646,168,194.1)",
                      "EB#540 L 50x50x5 (2312,7418.6,1219.2)-(2312,7282.1,1321.3)", "EB#541 L 50x50x5 (4646,7418.6,1219.2)-(4646,7282.1,1321.3)"},
                     lines.Where(Function(l) l.StartsWith("StraightBeam EB#")).Select(Function(l) l.Substring(13)))
        ' The cleats' own web bolts hold the braces.
        Assert.DoesNotContain(lines, Function(l) l.StartsWith("Bolt Bolt#4 "))
    End Sub

    <Fact>
    Public Sub CantileverKeepsTheUserRowsBeyondTheRafter()
        Dim joint = Program.Start(ProgId, "models/roof-cantilever.model")
        Assert.True(CBool(joint.Rule.IsCantilever))
        Assert.Equal(2500.0, CDbl(joint.Rule.RoofBaySpan), 1)
        Dim lines = Printed(joint)
        Assert.Equal(4, lines.Count(Function(l) l.StartsWith("StraightBeam SRS#1") AndAlso l.Contains("(1250,")))
        Assert.Contains(lines, Function(l) l.StartsWith("StraightBeam DBCleat#11"))
        ' Restraining cladding does not hold a cantilever.
        Rebuild(joint, Sub(rule) rule.CladdingType = "Restraining")
        Assert.Equal("NonRestraining", CStr(joint.Rule.CladdingType))
    End Sub

    <Fact>
    Public Sub PagesShowTheJointAndAChangeRebuildsIt()
        Dim titles = Function(f As Form) f.Controls.OfType(Of TabControl)().Single().TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray()
        Dim bay = Program.CreateSheet(Program.Start(ProgId, "models/roof-bay.model"))
        Assert.Equal({"Restraint system", "Eaves braces", "Diagonal braces"}, titles(bay))
        Dim restraint = bay.Controls(0).Controls(0).Controls(0)
        Assert.Equal("ROOF_PURLINTIE", restraint.Controls("MainStrutTypeText").Text)
        Assert.Equal("Restraining", CObj(restraint.Controls("CladdingTypeList")).stringKey)

        Dim joint = Program.Start(ProgId, "models/roof-cantilever.model")
        Dim sheet = Program.CreateSheet(joint)
        Assert.Equal({"Cantilever restraint system", "Diagonal braces"}, titles(sheet))
        CObj(sheet.Controls(0).Controls(0).Controls(0).Controls("SettingOut1Edit")).DoubleValue = 1000.0
        Assert.Equal(1000.0, CDbl(joint.Rule.SettingOut1))
        Assert.Contains(Printed(joint), Function(l) l.StartsWith("StraightBeam SRS#100") AndAlso l.Contains("(1000,"))
    End Sub

    <Fact>
    Public Sub SavedJointRebuildsInANewRule()
        Dim joint = Program.Start(ProgId, "models/roof-bay-cleats.model")
        Dim saved = Rebuild(joint, Sub(rule) rule.CladdingType = "NonRestraining")
        ' As a reopened model: the host hands the joint a new rule and loads it; no Query.
        joint.Rule = CreateObject(ProgId)
        joint.LoadData(joint.Rule)
        Assert.Empty(MessageBoxes.Run(AddressOf joint.UpdateDrivenConstruction).Texts)
        Assert.Equal(saved, Printed(joint))
    End Sub

    ' The restraint table for this bay (on an eaves beam) by cladding, slope and span.
    <Theory>
    <InlineData("Restraining", 10, 7000, False, "ROOF_PURLINTIE", 3500, 2333.3, 4)>
    <InlineData("Restraining", 10, 7000, True, "ROOF_PURLINTIE", 0, 2333.3, 1)>
    <InlineData("Restraining", 10, 9500, False, "ROOF_PURLINTIE", 3166.7, 3166.7, 8)>
    <InlineData("NonRestraining", 10, 7000, False, "ROOF_SRS", 2333.3, 2333.3, 8)>
    <InlineData("NonRestraining", 10, 9500, False, "ROOF_SRS", 2375, 2375, 12)>
    <InlineData("TiledSteelDeck", 10, 7000, False, "ROOF_PURLINTIE", 2333.3, 2333.3, 8)>
    <InlineData("Restraining", 35, 7000, False, "ROOF_SRS", 2333.3, 2333.3, 8)>
    <InlineData("NonRestraining", 50, 7000, False, "ROOF_HDSRS", 2333.3, 2333.3, 8)>
    Public Sub RestraintTableSetsTheRowsByCladdingSlopeAndSpan(cladding As String, slope As Double, span As Double, fewerRows As Boolean, strut As String, row As Double, eavesRow As Double, struts As Integer)
        Dim joint = Program.Start(ProgId, Changed("roof-bay.model", span, slope - 10, "set CladdingType " & cladding, "set DecreaseNoOfStandardRows " & fewerRows))
        Assert.Equal(strut, CStr(joint.Rule.MainStrutType))
        Assert.Equal(row, CDbl(joint.Rule.SettingOut1), 1)
        Assert.Equal(eavesRow, CDbl(joint.Rule.EavesBraceSettingOut1), 1)
        ' A strut a row in each of the four bays; with no standard rows only the braced bay's one.
        Assert.Equal(struts, Printed(joint).Count(Function(l) l.StartsWith("StraightBeam PT#") OrElse l.StartsWith("StraightBeam SRS#")))
    End Sub

    <Fact>
    Public Sub TiledSteelDeckBeyond9000Cancels()
        Dim boxes = MessageBoxes.Run(Sub() Assert.ThrowsAny(Of Exception)(Sub() Program.Start(ProgId, Changed("roof-bay.model", 9500, 0, "set CladdingType TiledSteelDeck"))))
        Assert.Contains("Tiled cladding on a steel deck is designed for bays up to 9000 mm; this bay spans 9500", boxes.Texts)
    End Sub

    <Fact>
    Public Sub DesignRuleBracesTheEavesOrTheRidgeBay()
        ' A low duo-pitch bay on an eaves beam needs no brace; a mono-pitch one is braced at its top bay.
        Dim joint = Program.Start(ProgId, "models/roof-bay.model")
        Rebuild(joint, Sub(rule) rule.DiagonalBraceUseDesingRule = True)
        Assert.Equal("", CStr(joint.Rule.DiagonalBracePurlinLevels))
        Dim lines = Rebuild(joint, Sub(rule) rule.RoofCondition = "MonoPitch")
        Assert.Equal("4,", CStr(joint.Rule.DiagonalBracePurlinLevels))
        Assert.Contains(lines, Function(l) l.StartsWith("StraightBeam DB#930"))
        ' Without an eaves beam the eaves bay is braced.
        Assert.Equal("1,", CStr(Program.Start(ProgId, "models/roof-cantilever.model").Rule.DiagonalBracePurlinLevels))
    End Sub

    <Fact>
    Public Sub BraceOutsideTheAngleLimitsIsMarkedUnavailable()
        Dim joint = Program.Start(ProgId, "models/roof-bay.model")
        Dim lines As String() = Nothing
        Dim boxes = MessageBoxes.Run(Sub() lines = Rebuild(joint, Sub(rule) rule.MinAngleOfDiagonalBrace = 30))
        Assert.Equal(2, lines.Count(Function(l) l.StartsWith("StraightBeam DB#9") AndAlso l.Contains(" ULT-Unavailable ")))
        Assert.Equal({"No diagonal brace could be placed in bay 2: a brace must rise at least 30 degrees and at most 65 degrees."}, boxes.Texts)
    End Sub

    <Fact>
    Public Sub BadlyOrderedEavesBraceCleatCancels()
        Dim model = IO.Path.GetTempFileName()
        File.WriteAllText(model, File.ReadAllText("models/roof-bay-cleats.model").Replace("bolt LCB1 12 2358 ", "bolt LCB1 12 2308 "))
        Dim boxes = MessageBoxes.Run(Sub() Assert.ThrowsAny(Of Exception)(Sub() Program.Start(ProgId, model)))
        Assert.Contains("A lower eaves-brace cleat lies beyond its setting out", boxes.Texts.First())
    End Sub
End Class
