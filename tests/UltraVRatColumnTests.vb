Imports System.IO
Imports AstSTEELAUTOMATIONLib
Imports AxASTCONTROLSLib
Imports ExampleHost
Imports JalreVan
Imports Xunit

''' <summary>
''' Builds the vertical-rail-at-column rule through the example host on shipped column models, often
''' edited, and checks the printed members, holes, bolts and plates, the property sheet, saved data
''' and the boxes raised.
''' </summary>
Public Class UltraVRatColumnTests
    ''' <summary>
    ''' Program id that Build and Program.Start hand to the host.
    ''' </summary>
    Private Const ProgId As String = "JalreVan.UltraVRatColumn"

    Private Shared Function Model(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "models", name)
    End Function

    ' The shipped model with its lines passed through edit and the extra lines added, as a file of its own.
    Private Shared Function EditedModel(edit As Func(Of String, String), ParamArray extra As String()) As String
        ' GetTempFileName creates an empty file with a unique name, which WriteAllLines then
        ' overwrites.
        Dim file = Path.GetTempFileName()
        ' An edit that returns Nothing drops that line, so a test can remove beams or bolts; the
        ' extra lines come after all the edited ones.
        IO.File.WriteAllLines(file, IO.File.ReadAllLines(Model("vrat-column.model")).Select(edit).Where(Function(l) l IsNot Nothing).Concat(extra))
        Return file
    End Function

    Private Shared Function Build(modelPath As String) As String()
        Dim output As New StringWriter
        ' Run prints the created objects to output; message boxes are not caught here, so callers
        ' that expect boxes wrap Build in MessageBoxes.Run.
        Program.Run(ProgId, modelPath, output)
        ' Splits on Environment.NewLine only and drops empty entries.
        Return output.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Shared Function Count(lines As String(), start As String) As Integer
        Return lines.Count(Function(l) l.StartsWith(start))
    End Function

    <Fact>
    Public Sub RailCleatBuildsARailPerGapWithCleatsOnTheRailCleats()
        ' Rails stand at x -3 in three pieces: 1500.7 to 3500.7, 3500.7 to 5500.7, and 5500.7 up
        ' to 6400.
        Dim lines = Build(Model("vrat-column.model"))
        ' Two gaps between three rails and one up to the eaves beam, left of the column.
        Assert.Equal({"StraightBeam VR#60 ULT VR 14614 (-3,1500.7,145)-(-3,3500.7,145)",
                      "StraightBeam VR#61 ULT VR 14614 (-3,3500.7,145)-(-3,5500.7,145)",
                      "StraightBeam VR#62 ULT VR 14614 (-3,5500.7,145)-(-3,6400,145)"}, lines.Where(Function(l) l.StartsWith("StraightBeam VR#")))
        ' The lower cleat lies on the column's 8 mm rail cleat; the upper end clears the Z rail's flange with a dropped cleat.
        Assert.Contains("StraightBeam Cleat#70 L 50x50x5 (-53,1508.7,137)-(-53,1508.7,17)", lines)
        Assert.Contains("StraightBeam Cleat#700 L 75x75x6 (-53,3499.3,17)-(-53,3499.3,137)", lines)
        Assert.Contains("BeamMultiContourNotch Not_Visible Cleat#700@- (-53,3499.3,137) (-53,3499.3,116) (-53,3484.3,116) (-53,3484.3,137)", lines)
        Assert.Contains("StraightBeam Cleat#722 L 50x50x5 (-53,6400,35)-(-53,6400,145)", lines)
        ' The rails' own bolts fix the cleats, so only cleat, flange and eaves bolts are new.
        Assert.Equal(8, Count(lines, "Bolt "))
        Assert.Equal(3, Count(lines, "Hole "))
        Assert.Equal(0, Count(lines, "plate "))
    End Sub

    <Fact>
    Public Sub AWallWithoutAnEavesBeamGetsRailsBetweenItsSideRailsOnly()
        ' Every line containing "EB" is dropped, which removes the eaves beam from the model.
        Dim lines = Build(EditedModel(Function(l) If(l.Contains("EB"), Nothing, l)))
        Assert.Equal(2, Count(lines, "StraightBeam VR#"))
        ' With no eaves beam, no object is printed at x -33 and height 6400.
        Assert.Equal(0, lines.Count(Function(l) l.Contains("(-33,6400,")))
    End Sub

    ' Fewer rails on the other side: this side's struts are as before, with through holes only at the rail both sides share.
    <Fact>
    Public Sub FewerRailsOnTheOtherSideBuildTheSameStruts()
        Dim fewer = Path.GetTempFileName()
        ' Picking only R1 on the other side leaves that side with fewer rails than this one.
        File.WriteAllText(fewer, File.ReadAllText(Model("vrat-column-pcr.model")).Replace("pick R1 R3 R2", "pick R1"))
        Dim lines As String() = Nothing
        ' No box is raised for the mismatch.
        Assert.Empty(MessageBoxes.Run(Sub() lines = Build(fewer)).Texts)
        ' The struts match those of the unedited model, line for line and in order.
        Assert.Equal(Build(Model("vrat-column-pcr.model")).Where(Function(l) l.StartsWith("StraightBeam")), lines.Where(Function(l) l.StartsWith("StraightBeam")))
        ' One through hole remains, at 1500.7, the rail both sides share.
        Assert.Equal({"Hole Not_Visible D14 (-33,1500.7,107.5) (33,1500.7,107.5)"}, lines.Where(Function(l) l.StartsWith("Hole Not_Visible")))
    End Sub

    <Fact>
    Public Sub ChangeOfHandingBuildsOnTheRightRailsAndTheirBolts()
        ' Changing the handing moves the rails to x +3, and each piece runs down from the upper
        ' rail to the lower one.
        Dim lines = Build(EditedModel(Function(l) l, "set VRatColumnChangeHanding True"))
        Assert.Equal({"StraightBeam VR#60 ULT VR 14614 (3,3500.7,145)-(3,1500.7,145)",
                      "StraightBeam VR#61 ULT VR 14614 (3,5500.7,145)-(3,3500.7,145)",
                      "StraightBeam VR#62 ULT VR 14614 (3,6400,145)-(3,5500.7,145)"}, lines.Where(Function(l) l.StartsWith("StraightBeam VR#")))
        ' The cleat mirrors the left-handed one, at x +53 instead of -53.
        Assert.Contains("StraightBeam Cleat#80 L 50x50x5 (53,1508.7,17)-(53,1508.7,137)", lines)
    End Sub

    <Fact>
    Public Sub FinPlateBuildsTwoWeldedPlatesPerRail()
        Dim lines = Build(Model("vrat-column-finplate.model"))
        Assert.Equal(3, Count(lines, "StraightBeam VR#"))
        Assert.Equal(0, Count(lines, "StraightBeam Cleat#"))
        Assert.Contains("plate Cold_Rolled_Tie#90 145.5x100x8 (-25,1550.7,72.2)", lines)
        ' Six plates and six a6 welds, two of each per rail.
        Assert.Equal(6, Count(lines, "plate "))
        Assert.Equal(6, Count(lines, "Weld Weld#10 a6 "))
    End Sub

    <Fact>
    Public Sub WideFaceWithAPcrSectionBuildsPcrStrutsOnTheColumnLine()
        Dim lines = Build(Model("vrat-column-pcr.model"))
        Assert.Equal({"StraightBeam PCR#40 ULT SRS 14614 (0,3500.7,145.5)-(0,1500.7,145.5)",
                      "StraightBeam PCR#41 ULT SRS 14614 (0,5500.7,145.5)-(0,3500.7,145.5)",
                      "StraightBeam PCR#42 ULT SRS 14614 (0,6400,145.5)-(0,5500.7,145.5)"}, lines.Where(Function(l) l.StartsWith("StraightBeam PCR#")))
        ' Cleat holes for the rail bolts either side of the column, at every rail the struts meet.
        Assert.Equal(5, Count(lines, "Hole Not_Visible D14 (-33,"))
        ' The top cleat may carry either name, and the two counts together must come to 2.
        Assert.Equal(2, Count(lines, "StraightBeam Cleat#822 ") + Count(lines, "StraightBeam Cleat#722 "))
    End Sub

    <Fact>
    Public Sub PagesShowTheJointAndAChangeRebuildsIt()
        ' Program.Start builds the joint without printing; the sheet is disposed at the end of the
        ' Using block.
        Dim joint = Program.Start(ProgId, Model("vrat-column-finplate.model"))
        Using sheet = Program.CreateSheet(joint)
            Dim pages = sheet.Controls.OfType(Of TabControl)().Single().TabPages.Cast(Of TabPage)().Select(Function(t) t.Controls(0)).ToList()
            Assert.Equal({"Vertical rails", "Fixing method", "Fixing parameters"}, sheet.Controls.OfType(Of TabControl)().Single().TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
            ' Controls are looked up by name on each tab's first child.
            Assert.Equal("Narrow", CType(pages(0).Controls("FixingFaceList"), AxAstComboTableControl).stringKey)
            Assert.Equal("FinPlate", CType(pages(1).Controls("FixingMethodList"), AxAstComboTableControl).stringKey)
            Dim thickness = CType(pages(2).Controls("PlateThicknessEdit"), AxAstUnitControl)
            Assert.Equal(8.0, thickness.DoubleValue)
            Assert.True(thickness.Enabled)

            ' Setting the value writes to the rule and rebuilds the joint without a call to
            ' UpdateDrivenConstruction, as the next two checks show.
            thickness.DoubleValue = 10
            Assert.Equal(10.0, CType(joint.Rule, UltraVRatColumn).VRatColumnPlateThickness)
            Assert.Equal(6, joint.CreatedObjects.OfType(Of plate)().Count(Function(p) p.Thickness = 10))
        End Using
    End Sub

    <Fact>
    Public Sub SavedSettingsLoadIntoANewRule()
        Dim joint = Program.Start(ProgId, Model("vrat-column.model"))
        Dim rule = CType(joint.Rule, UltraVRatColumn)
        rule.VRatColumnOffset = 12.5
        rule.VRatColumnChangeHanding = True
        ' The rebuild runs before SaveData so the saved objects match the saved settings.
        joint.UpdateDrivenConstruction()
        joint.SaveData(rule)
        Dim saved = joint.CreatedObjects.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()

        ' As a reopened model: the host hands the joint a new rule and loads it; no Query.
        Dim loaded As New UltraVRatColumn
        ' The new rule is attached before LoadData, as for a reopened model.
        joint.Rule = loaded
        joint.LoadData(loaded)
        Assert.Equal(12.5, loaded.VRatColumnOffset)
        Assert.True(loaded.VRatColumnChangeHanding)
        ' The rebuild from loaded settings raises no box and gives the same object strings as
        ' before saving.
        Assert.Empty(MessageBoxes.Run(AddressOf joint.UpdateDrivenConstruction).Texts)
        Assert.Equal(saved, joint.CreatedObjects.Cast(Of Object)().Select(Function(o) o.ToString()))
    End Sub

    <Fact>
    Public Sub ARebuildOnDeepRailsWhoseCleatsAreBoltedInTheModelGivesTheSameResult()
        ' On 200 deep rails the bottom dropped cleats, joined to the model's rail cleat bolts, are shorter than the rail cleats.
        Dim joint = Program.Start(ProgId, EditedModel(Function(l) l.Replace("ULT Z 14614", "ULT Z 20218").Replace(" 72.5 ", " 100 ").Replace(" 115 ", " 170 ").Replace(" 107 ", " 162 ").Replace(" 144.1 ", " 199.1 ")))
        Dim built = joint.CreatedObjects.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
        ' Two rebuilds in a row: the second starts from what the first produced, and both must
        ' match the first build.
        joint.UpdateDrivenConstruction()
        joint.UpdateDrivenConstruction()
        Assert.Equal(built, joint.CreatedObjects.Cast(Of Object)().Select(Function(o) o.ToString()))
    End Sub

    <Fact>
    Public Sub TheSheetOpensAgainAfterItWasClosedAndTheJointRebuilt()
        Dim joint = Program.Start(ProgId, Model("vrat-column.model"))
        ' The sheet is closed before the rebuild, and a new one must still open with all three
        ' tabs.
        Program.CreateSheet(joint).Dispose()
        Assert.Empty(MessageBoxes.Run(AddressOf joint.UpdateDrivenConstruction).Texts)
        Using sheet = Program.CreateSheet(joint)
            Assert.Equal(3, sheet.Controls.OfType(Of TabControl)().Single().TabPages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutRailCleatBoltsItSaysSoAndUsesFinPlates()
        Dim joint As Joint = Nothing
        ' Every bolt line is dropped, so the model has no rail cleat bolts.
        Dim boxes = MessageBoxes.Run(Sub() joint = Program.Start(ProgId, EditedModel(Function(l) If(l.StartsWith("bolt "), Nothing, l))))
        Assert.Equal({"No rail cleat bolt was found 33 mm either side of the column at side rail ""1"". The vertical rails are fixed with fin plates instead."}, boxes.Texts)
        ' The rule switches itself to fin plates, giving the usual six.
        Assert.Equal("FinPlate", CType(joint.Rule, UltraVRatColumn).VRatColumnFixingMethod)
        Assert.Equal(6, joint.CreatedObjects.OfType(Of plate)().Count())
    End Sub

    <Fact>
    Public Sub ARailThatIsNotUltraCancelsWithItsSection()
        Dim modelPath = EditedModel(Function(l) l.Replace("""ULT Z 14614""", """UB 305x165x40"""))
        ' The Throws assertion runs inside MessageBoxes.Run, so the box raised before the cancel
        ' is closed and its text captured.
        Dim boxes = MessageBoxes.Run(Sub() Assert.Throws(Of ASBaseLibrary.CancelRuleException)(Sub() Program.Start(ProgId, modelPath)))
        Assert.Equal({"The side rail section UB 305x165x40 is not an Ultra side rail section, so no vertical rails can be fixed to it."}, boxes.Texts)
    End Sub
End Class
