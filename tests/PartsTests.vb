Imports System.IO
Imports MacroPgLetter
Imports Mastercam
Imports Mastercam.Operations.Types

''' <summary>
''' The parts the commands are built from: tools, contour operations, settings and the font file.
''' </summary>
Public Class PartsTests
    Public Sub New()
        Drawing.Clear()
    End Sub

    <Fact>
    Public Sub McTools_ThirtyDistinctNamesNumberedInOrder()
        ' The 30 tool names map to 0 through 29, in dictionary order.
        Dim tools = TPTools.mcTools()
        Assert.Equal(Enumerable.Range(0, 30), tools.Values)
    End Sub

    <Fact>
    Public Sub CreatOpTool_PicksTheClassAndSharesTheNumber()
        ' Tool type 3 gives a DrillTool. The tool number 4 also sets both offsets, and the four
        ' feeds fill plunge, retract, RPM and feed, in that order.
        Dim drill = TPTools.CreatOpTool(3, 4, 6.5, {1, 2, 3, 4})
        Assert.IsType(Of Tools.DrillTool)(drill)
        Assert.Equal({4, 4, 4}, {drill.Number, drill.DiameterOffset, drill.LengthOffset})
        Assert.Equal({1.0, 2, 3, 4}, {drill.PlungeFeed, drill.RetractFeed, drill.RPM, drill.Feed})
        ' Type 0 gives an UndefinedTool.
        Assert.IsType(Of Tools.UndefinedTool)(TPTools.CreatOpTool(0, 1, 1, {1, 2, 3, 4}))
        ' Type 26 with a two-element feed array is expected to give an UndefinedTool with feeds of
        ' 500, 5000, 6000 and 1000.
        Dim wrongFeeds = TPTools.CreatOpTool(26, 2, 1, {9, 9})
        Assert.IsType(Of Tools.UndefinedTool)(wrongFeeds)
        Assert.Equal({500.0, 5000, 6000, 1000}, {wrongFeeds.PlungeFeed, wrongFeeds.RetractFeed, wrongFeeds.RPM, wrongFeeds.Feed})
        ' Each of the three calls commits its tool, so three tools are listed.
        Assert.Equal(3, Drawing.ToolList.Count)
    End Sub

    <Fact>
    Public Sub CreatTPContour_CutTypeSetsDepthCutsOrRamp()
        Dim tool = TPTools.CreatOpTool(21, 7, 0.2, {1, 2, 3, 4})
        ' zMax becomes the clearance and zMin the depth. The spindle speed is the tool's third
        ' feed value, 3. Cut type 1 turns on depth cuts stepping by cutdeap.
        Dim cut As New AssocParams.cutParams With {.zMax = 25, .zMin = -0.3, .cutType = 1, .cutdeap = 0.05}
        Dim depthCuts = TPContour.CreatTPContour({}, tool, cut)
        Assert.True(depthCuts.DepthCuts.Enabled)
        Assert.Equal(0.05, depthCuts.DepthCuts.MaxRoughStep)
        Assert.Equal(25.0, depthCuts.Linking.Clearance)
        Assert.Equal(-0.3, depthCuts.Linking.Depth)
        Assert.Equal(3.0, depthCuts.SpindleSpeed)

        ' Cut type 2 uses a zig-zag ramp of cutdeap depth and contour subtype 4 instead of depth
        ' cuts.
        cut.cutType = 2
        Dim ramp = TPContour.CreatTPContour({}, tool, cut)
        Assert.False(ramp.DepthCuts.Enabled)
        Assert.Equal(RampMotionType.ZigZag, ramp.Ramp.MotionType)
        Assert.Equal(0.05, ramp.Ramp.Depth)
        Assert.Equal(4, ramp.CutParams.ContourSubtype)

        ' Any other cut type turns on neither depth cuts nor the zig-zag ramp.
        cut.cutType = 0
        Dim plain = TPContour.CreatTPContour({}, tool, cut)
        Assert.False(plain.DepthCuts.Enabled)
        Assert.NotEqual(RampMotionType.ZigZag, plain.Ramp.MotionType)
    End Sub

    <Fact>
    Public Sub Settings_WithoutKernel32_SaveFailsAndReadReportsIt()
        ' Saving goes through kernel32, so where kernel32 is not available both saving and reading
        ' the settings fail.
        Assert.False(MacroConfig.Set_CfgParams(LetteringTests.Params()))
        Assert.False(MacroConfig.Get_Params()._success)
    End Sub

    <Fact>
    Public Sub WriteSettingsFile_WritesOnceAndKeepsTheFile()
        ' A fresh name keeps this font file apart from other runs.
        Dim name = "test-" & Guid.NewGuid().ToString("N")
        Dim fontFile = ScriptResources.SettingsFileWriter.WriteSettingsFile(name, "1.0 - 0 - 0 - 0")
        Assert.Equal(Path.Combine(Mastercam.IO.SettingsManager.SharedDirectory, "fonts", name & ".tf"), fontFile)
        Assert.Equal({"[FONT]", ";  MAG - P - DL - I" & vbTab & "MAG - P - DL - I", vbTab & "1.0 - 0 - 0 - 0" & vbTab, "[END]"}, File.ReadAllLines(fontFile))
        ' A second write with other content returns the same path and leaves the first content in
        ' the file.
        Assert.Equal(fontFile, ScriptResources.SettingsFileWriter.WriteSettingsFile(name, "other"))
        Assert.Contains(vbTab & "1.0 - 0 - 0 - 0" & vbTab, File.ReadAllLines(fontFile))
        ' The test removes its font file from the shared folder.
        File.Delete(fontFile)
    End Sub
End Class
