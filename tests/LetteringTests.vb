Imports System.IO
Imports MacroPgLetter
Imports Mastercam

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The add-in's commands, run against the host stand-in's in-memory drawing.
''' </summary>
Public Class LetteringTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so the shared in-memory drawing is emptied before
    ''' every test. Parallel runs are turned off for the assembly because every test shares that
    ''' drawing.
    ''' </summary>
    Public Sub New()
        Drawing.Clear()
    End Sub

    ''' <summary>
    ''' _fonttype is a position in the font list; 4 means Outline, as the font-mode test shows.
    ''' _success is preset as though the dialog had read well.
    ''' </summary>
    Friend Shared Function Params(Optional text As String = "AB", Optional macro As Boolean = False) As MacroConfig.AssParams
        Return New MacroConfig.AssParams With {._fonttype = 4, ._fontheight = 5, ._fontspacing = 1, ._lettertext = text,
            ._letterBolMacro = macro, ._tooltype = 21, ._toolnumber = 7, ._tooldim = 0.2, ._toolRMP = 8000, ._toolFeed = 300,
            ._cuttype = 1, ._zMin = -0.1, ._cutstep = 0.05, ._success = True}
    End Function

    ''' <summary>
    ''' Each line answers one point request, in order. An empty line is a cancelled pick.
    ''' </summary>
    Private Shared Sub Pick(ParamArray lines As String())
        Console.SetIn(New StringReader(String.Join(vbLf, lines) & vbLf))
    End Sub

    <Fact>
    Public Sub Run_UnderThisHost_ThrowsTheVersionMessage()
        Dim ex = Assert.Throws(Of Exception)(Sub() Call New Main().Run(0))
        Assert.Equal(AssocParams._ErrorText4, ex.Message)
    End Sub

    <Fact>
    Public Sub LetteringMarco_MakesTenDigitOperationsAndReusesTheTool()
        Pick("10 20 0", "0 0 0")
        Assert.True(LetteringMarco(Params()))
        ' The digit 0 comes first, under NCI name 10, followed by 1 to 9.
        Assert.Equal({"10", "1", "2", "3", "4", "5", "6", "7", "8", "9"}, Drawing.OperationList.Select(Function(o) o.NCIName))
        ' Each digit's geometry lies on level 10 plus the digit, so 0 is on level 10 and 9 on
        ' level 19.
        Assert.All(Drawing.EntityList, Sub(e) Assert.Equal(10 + CInt(CStr(e.Letter)), e.Level))
        Assert.Equal(7, Drawing.ToolList.Single().Number)
        Assert.All(Drawing.OperationList, Sub(o) Assert.True(o.Selected AndAlso o.Regenerate()))

        ' A second run adds ten more operations but keeps the single tool 7. Every operation, old
        ' or new, still has exactly one chain.
        Assert.True(LetteringMarco(Params()))
        Assert.Single(Drawing.ToolList)
        Assert.Equal(20, Drawing.OperationList.Count)
        Assert.All(Drawing.OperationList, Sub(o) Assert.Single(o.Chains))
    End Sub

    <Fact>
    Public Sub LetteringMarco_CancelledPick_CreatesNothing()
        ' The empty line cancels the first pick, so neither a tool nor an operation is created.
        Pick("")
        Assert.False(LetteringMarco(Params()))
        Assert.Empty(Drawing.OperationList)
        Assert.Empty(Drawing.ToolList)
    End Sub

    <Fact>
    Public Sub LetteringChainAll_ChainsEveryEntityOnTheLevel()
        ' CreateLetters skips the spaces of "A B C", leaving three entities on level 101. These
        ' give one operation with three chains.
        Mastercam.IO.LevelsManager.SetMainLevel(101)
        GeometryUtility.LetterCreationManager.CreateLetters(New GeometryUtility.Types.LetterCreationData With {.LetterText = "A B C", .FontHeight = 5})
        Assert.True(LetteringChainAll(Params(), 101))
        Dim op = Drawing.OperationList.Single()
        Assert.Equal("加工", op.Name)
        Assert.Equal("1234", op.NCIName)
        Assert.Equal(3, op.Chains.Length)
        Assert.True(op.Selected)
    End Sub

    <Fact>
    Public Sub LetteringChainAll_EmptyLevel_CreatesNothing()
        ' An empty level still returns True; it simply creates nothing.
        Assert.True(LetteringChainAll(Params(), 55))
        Assert.Empty(Drawing.OperationList)
        Assert.Empty(Drawing.ToolList)
    End Sub

    <Fact>
    Public Sub Lettering_MacroMarker_DrawsFixedTextThenShiftedDigits()
        Pick("10 20 0", "10 20 0")
        ' With the macro flag set, the text before <i> is drawn once on level 8 as NCI 1234. Each
        ' digit then follows as it does in LetteringMarco.
        Assert.True(Lettering(Params("AB<i>", True)))
        Dim fixedText = Drawing.OperationList.First()
        Assert.Equal({"1234", "10", "1", "2", "3", "4", "5", "6", "7", "8", "9"}, Drawing.OperationList.Select(Function(o) o.NCIName))
        Assert.Equal("AB", String.Concat(fixedText.Chains.Select(Function(c) c.Entity.Letter)))
        Assert.All(fixedText.Chains, Sub(c) Assert.Equal(8, c.Entity.Level))
        ' Two characters before the marker, each half the font height of 5.
        Assert.All(Drawing.OperationList.Skip(1), Sub(o) Assert.Equal(15.0, o.Chains.Single().Entity.Position.x))
        Assert.Equal(1, OccurrenceCount)
        Assert.True(Lettering(Params("AB<i>", True)))
        ' Running again gives each of the eleven new operations the same chain count as its match
        ' among the first eleven.
        Assert.Equal(Drawing.OperationList.Take(11).Select(Function(o) o.Chains.Length), Drawing.OperationList.Skip(11).Select(Function(o) o.Chains.Length))
    End Sub

    <Fact>
    Public Sub Lettering_DrawsInTheFontModeOfTheSavedPosition()
        Dim modes = LookupTables.IndexTables.CreateShiftedIndexMap()
        ' Twelve font positions cover the enum's twelve values, which skip 5.
        Assert.Equal(12, modes.Count)
        Assert.DoesNotContain(5, modes.Values)
        Pick("0 0 0")
        Assert.True(Lettering(Params("X")))
        ' Position 4 is the fifth case of mcFontTypes, 6.
        Assert.Equal(GeometryUtility.Types.FontModeType.Outline, Drawing.EntityList.Single().FontMode)
        Assert.Equal(4, DIC_FONTS("Outline"))
    End Sub

    <Fact>
    Public Sub Helpers_CountMarkersFindKeysAndMapFonts()
        ' The marker count ignores case, so <I> is counted too. Empty text gives -1 rather than 0.
        Assert.Equal(2, CharOccurrences("a<i>b<I>", "<i>"))
        Assert.Equal(-1, CharOccurrences("", "<i>"))
        ' FindKey returns the key whose value matches, and 0 when no pair has that value.
        Assert.Equal(3, FindKey(New Dictionary(Of Integer, Integer) From {{2, 5}, {3, 6}}, 6))
        Assert.Equal(0, FindKey(New Dictionary(Of Integer, Integer) From {{2, 5}}, 9))
        ' mcFontTypes takes the case number 5 and gives Outline, whose enum value is 6.
        Assert.Equal(GeometryUtility.Types.FontModeType.Outline, mcFontTypes(5))
    End Sub
End Class
