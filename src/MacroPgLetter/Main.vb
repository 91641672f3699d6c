' Turns a picked point and a parameter set into Mastercam lettering geometry and contour
' toolpaths; it can also cut contours from geometry already on one level. Main.Run takes a lock
' file, and Start reads the start level from the ini file and shows the dialog. Start then hands
' the parameters to LetteringMarco or LetteringChainAll. Each lettering routine follows the same
' order: find or make a machine group, reuse or create the tool, set the main level, create
' letters, chain that level, build and commit a contour, regenerate it, then refresh the view.
' Option Compare Text makes the string comparisons and InStr/Replace calls here case-insensitive,
' so "<I>" counts the same as "<i>".
Option Compare Text

Imports System.IO
Imports Mastercam.App
Imports Mastercam.Database
Imports Mastercam.Database.Types
Imports Mastercam.FileUtility
Imports Mastercam.IO
Imports Mastercam.Math
Imports Mastercam.Support
Imports Mastercam.GeometryUtility
Imports Mastercam.Operations
Imports Mastercam

Namespace MacroPgLetter
    ''' <summary>
    ''' Shared constants, module-level state and the lettering routines used by Main.
    ''' </summary>
    Public Module AssocParams
        Public Const _promptText As String = "请选择或输入文字起始点："
        Public Const _ErrorText1 As String = "获取参数错误,程序退出。"
        Public Const _ErrorText2 As String = "输入TEXT内容不可为空。"
        Public Const _ErrorText3 As String = "仅允许同时运行一个实例。 "
        Public Const _ErrorText4 As String = "宏刻字扩展最低支持Mastercam2018. "
        Public Const GroupName As String = "SubPG"
        Public Const ModeNCIlName As String = "1234"
        ''' <summary>
        ''' These are module-level, so values set by one Lettering call stay until a later call
        ''' overwrites them.
        ''' </summary>
        Public OccurrenceCount As Int32
        Public NOV_Offset As Double
        Public Const ExeName As String = "宏自动刻字"
        Public Const ExeVerstion As String = "1.0.0.3"
        Public BuildingDate As String = "2020.03.04"
        ''' <summary>
        ''' Both maps are built once, when the module is first accessed, by calling TPTools and
        ''' LookupTables.
        ''' </summary>
        Public DIC_TOOLS As Dictionary(Of String, Integer) = TPTools.mcTools()
        Public DIC_FONTS As Dictionary(Of String, Integer) = LookupTables.IndexTables.CreateNameIndexMap()

        ''' <summary>
        ''' Engraves the dialog text at a picked point. If the text holds the "&lt;i&gt;" marker, it
        ''' also engraves the digits 0 to 9 at one shifted point, each digit on its own level with
        ''' its own contour operation. It returns False if the pick is cancelled or any exception is
        ''' reported.
        ''' </summary>
        Public Function Lettering(mps As MacroConfig.AssParams, Optional _defLevel As Integer = 8) As Boolean

            Dim SelPnt As Point3D

            ' A cancelled pick returns before the Try block, so no group, tool or geometry is
            ' created.
            If SelectionManager.AskForPoint(_promptText, Mastercam.IO.Types.PointMask.PointMaskAnyLocation, SelPnt) = False Then Return False


            Try
                Dim objCPlane As Mastercam.IO.View = ViewManager.CPlane


                Dim IsTP As Boolean = False

                ' Operations need a machine group, so one is created only when the file has none.
                If SearchManager.IsAnyGroups() = False Then
                    MachineDefManager.CreateMillMachineGroup()
                End If

                Dim SelTool As Tool = Nothing

                ' The first existing tool whose number matches is reused, so running again does
                ' not add duplicate tools.
                If SearchManager.IsAnyTools() Then
                    For Each Sttool As Tool In SearchManager.GetTools()
                        If Sttool.Number = mps._toolnumber Then
                            SelTool = Sttool
                            Exit For
                        End If
                    Next
                End If
                If SelTool Is Nothing Then
                    ' A tool is created only when no tool with that number exists; the last two
                    ' slots of the array carry the dialog's RMP and feed values.
                    SelTool = TPTools.CreatOpTool(mps._tooltype, mps._toolnumber, mps._tooldim, {500, 5000, mps._toolRMP, mps._toolFeed}, 0)
                End If

                Dim _flagIsPARA As Boolean = False
                Dim IpText As String = mps._lettertext
                Dim Sd_Offset As Double

                ' The marker only counts in macro mode. Text without "<i>" leaves _flagIsPARA
                ' False, so only the plain text is engraved.
                If mps._letterBolMacro = True Then
                    If InStr(IpText, "<i>") > 0 Then
                        OccurrenceCount = CharOccurrences(IpText, "<i>")
                        NOV_Offset = 0.5 * mps._fontheight + mps._fontspacing
                        ' The digit start is shifted right by half the font height for each
                        ' character before the first marker. For example, with "AB<i>" and height
                        ' 10, InStr gives 3, so the shift is 2 × 0.5 × 10 = 10.
                        Sd_Offset = InStr(IpText, "<i>") - 1
                        Sd_Offset = Sd_Offset * 0.5 * mps._fontheight
                        ' Start=1 with the default count removes every marker, not just the first.
                        ' Text that was only markers becomes empty and skips the plain-text pass.
                        IpText = Replace(IpText, "<i>", "", 1)
                        _flagIsPARA = True
                    End If
                End If

                Dim mcFonMode As Integer = LookupTables.IndexTables.CreateShiftedIndexMap()(mps._fonttype)
                Dim IsAligned As GeometryUtility.Types.FontAlignmentType

                ' Only a value of 1 centres the text; every other value falls back to left
                ' alignment.
                If mps._letteralign = 1 Then
                    IsAligned = GeometryUtility.Types.FontAlignmentType.CenterAligned
                Else
                    IsAligned = GeometryUtility.Types.FontAlignmentType.LeftAligned
                End If


                '1、没重复字符的情况，执行一次
                If Not String.IsNullOrEmpty(IpText) Then
                    ' The plain text starts at the picked point itself, unlike the digits, which
                    ' start at the shifted point.
                    Dim LetterParam1 As New GeometryUtility.Types.LetterCreationData
                    LetterParam1.FontAlignment = IsAligned
                    LetterParam1.FontHeight = mps._fontheight
                    LetterParam1.FontMode = CType(mcFonMode, GeometryUtility.Types.FontModeType)
                    LetterParam1.FontRadius = 0
                    LetterParam1.FontSpacing = mps._fontspacing
                    LetterParam1.LetterText = IpText
                    LetterParam1.StartingPoint = SelPnt


                    ' The main level is set before CreateLetters so the new letters land on
                    ' _defLevel, which ChainAll then reads back. A level that holds earlier
                    ' geometry is passed over, ten at a time.
                    Do While SearchManager.IsAnyGeometry(_defLevel)
                        _defLevel += 10
                    Loop
                    LevelsManager.SetMainLevel(_defLevel)
                    LevelsManager.SetLevelName(_defLevel, "刻字")
                    ' If CreateLetters fails, no contour is attempted, but IsTP is still set
                    ' below, so the view refresh still runs.
                    If GeometryUtility.LetterCreationManager.CreateLetters(LetterParam1) Then
                        '进行挖槽加工；

                        Dim lst_Chain As Chain() = ChainManager.ChainAll(_defLevel)
                        ' zMax is fixed at 5 here, while the other two routines read it from the
                        ' saved configuration.
                        Dim CutPs As AssocParams.cutParams
                        CutPs.cutdeap = mps._cutstep
                        CutPs.cutType = mps._cuttype
                        CutPs.zMax = 5
                        CutPs.zMin = mps._zMin


                        Dim Tp As Mastercam.Operations.ContourOperation = TPContour.CreatTPContour(lst_Chain, SelTool, CutPs)
                        If Tp IsNot Nothing Then


                            ' Every plain-text operation shares the same NCI name, ModeNCIlName.
                            Tp.NCIName = AssocParams.ModeNCIlName
                            Tp.Name = "刻字"
                            ' Regenerate runs only after a successful Commit, so a rejected
                            ' operation is never regenerated.
                            If Tp.Commit() Then
                                Tp.Regenerate()
                            End If

                        End If
                    End If

                    IsTP = True
                End If


                '1、重复字符的循环次数，循环执行0-9 
                If _flagIsPARA = True Then
                    ' The group is created before the digit loop, and the returned group is not
                    ' used further here.
                    Dim new_group = GroupManager.NewGroup(GroupManager.GetActiveMachineGroup(), "刻字")
                    ' Only X moves; Y and Z stay at the pick, so all ten digits share one start
                    ' point.
                    Dim Tw_selpnt As New Point3D(SelPnt.x + Sd_Offset, SelPnt.y, SelPnt.z)

                    Dim LetterParam2 As New GeometryUtility.Types.LetterCreationData
                    LetterParam2.FontAlignment = IsAligned
                    LetterParam2.FontHeight = mps._fontheight
                    LetterParam2.FontMode = CType(mcFonMode, GeometryUtility.Types.FontModeType)
                    LetterParam2.FontRadius = 0
                    LetterParam2.FontSpacing = mps._fontspacing
                    LetterParam2.StartingPoint = Tw_selpnt

                    ' Starting at 10 + i keeps digits off the default text level 8. For example,
                    ' if text went to 18 because 8 was occupied, digit 8 finds 18 occupied and
                    ' moves to 28.
                    For i As Integer = 0 To 9
                        ' Each digit goes on its own empty level, 10 to 19, or ten up while one
                        ' holds geometry, so ChainAll picks up only that digit.
                        Dim level As Integer = 10 + i
                        Do While SearchManager.IsAnyGeometry(level)
                            level += 10
                        Loop
                        Dim _offsetLevel As Integer = i
                        LevelsManager.SetMainLevel(level)
                        LevelsManager.SetLevelName(level, CStr(i))
                        LetterParam2.LetterText = CStr(i)

                        If GeometryUtility.LetterCreationManager.CreateLetters(LetterParam2) Then
                            '进行挖槽加工；

                            Dim lst_Chain As Chain() = ChainManager.ChainAll(level)
                            Dim CutPs As AssocParams.cutParams
                            CutPs.cutdeap = mps._cutstep
                            CutPs.cutType = mps._cuttype
                            CutPs.zMax = 5
                            CutPs.zMin = mps._zMin


                            Dim Tp As Mastercam.Operations.ContourOperation = TPContour.CreatTPContour(lst_Chain, SelTool, CutPs)
                            If Tp IsNot Nothing Then
                                ' The NCI name follows the digit, except that 0 maps to "10".
                                ' Digits 1 to 9 give "1" to "9", so no operation gets "0".
                                If _offsetLevel = 0 Then _offsetLevel = 10
                                Tp.NCIName = CStr(_offsetLevel)
                                Tp.Name = i.ToString()
                                If Tp.Commit() Then
                                    Tp.Regenerate()
                                End If

                            End If
                        End If
                    Next

                    IsTP = True
                End If


                ' Selecting all operations here includes ones that existed before this call.
                If IsTP = True Then
                    OperationsManager.SelectAllOperations()
                    OperationsManager.RefreshOperationsManager()
                    ExternalAppsManager.PostFTCommand("VIEWZOOM(0.0,0.0,0.0,1.0,1.0);")
                    ExternalAppsManager.PostFTCommand("VIEWFIT;")
                End If

                Return True
            Catch ex As Exception
                DialogManager.Error(ex.Message, ExeName)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Counts non-overlapping occurrences of CharStr by deleting the first match, one at a
        ''' time, until none is left. An empty input on either side returns −1, and an exception
        ''' returns 0.
        ''' </summary>
        Public Function CharOccurrences(myStr As String, CharStr As String) As Integer
            Dim occurrences As Integer = 0

            If String.IsNullOrEmpty(myStr) OrElse String.IsNullOrEmpty(CharStr) Then
                Return -1
            End If
            Try

                Dim L As Integer = CharStr.Length

                ' For example, with "a<i>b<i>", the first pass removes at index 1 and leaves
                ' "ab<i>"; the second removes at index 2 and leaves "ab". The count is 2.
                While InStr(myStr, CharStr) > 0
                    myStr = myStr.Remove(InStr(myStr, CharStr) - 1, L)
                    occurrences += 1
                End While

                Return occurrences

            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Cuts one contour through every chain on sellevel, default 101, using the dialog's tool
        ''' and depth settings. It creates no letters and asks for no point.
        ''' </summary>
        Public Function LetteringChainAll(mps As MacroConfig.AssParams, Optional sellevel As Integer = 101) As Boolean

            Try
                Dim objCPlane As Mastercam.IO.View = ViewManager.CPlane


                Dim lst_Chain As Chain() = ChainManager.ChainAll(sellevel)

                Dim IsTP As Boolean = False

                ' With no chains, no group, tool or operation is made, yet the function still
                ' returns True.
                If Linq.Enumerable.[Any](lst_Chain) Then

                    If SearchManager.IsAnyGroups() = False Then
                        MachineDefManager.CreateMillMachineGroup()
                    End If

                    Dim SelTool As Tool = Nothing


                    If SearchManager.IsAnyTools() Then
                        For Each Sttool As Tool In SearchManager.GetTools()
                            If Sttool.Number = mps._toolnumber Then
                                SelTool = Sttool
                                Exit For
                            End If
                        Next
                    End If
                    If SelTool Is Nothing Then
                        SelTool = TPTools.CreatOpTool(mps._tooltype, mps._toolnumber, mps._tooldim, {500, 5000, mps._toolRMP, mps._toolFeed}, 0)
                    End If


                    Dim CutPs As AssocParams.cutParams
                    CutPs.cutdeap = mps._cutstep
                    CutPs.cutType = mps._cuttype
                    ' zMax comes from the stored configuration, not from mps, while zMin comes
                    ' from mps.
                    CutPs.zMax = MacroConfig.Get_Params()._zMax
                    CutPs.zMin = mps._zMin


                    Dim Tp As Mastercam.Operations.ContourOperation = TPContour.CreatTPContour(lst_Chain, SelTool, CutPs)
                    If Tp IsNot Nothing Then

                        Tp.NCIName = AssocParams.ModeNCIlName
                        Tp.Name = "加工"
                        If Tp.Commit() Then
                            Tp.Regenerate()
                            ' Selecting the new operation leaves it highlighted for the user. IsTP
                            ' is set even when Commit fails, as long as an operation object came
                            ' back.
                            Tp.Selected = True
                        End If

                        IsTP = True
                    End If

                    objCPlane = Nothing

                End If

                If IsTP = True Then
                    OperationsManager.RefreshOperationsManager()
                    ExternalAppsManager.PostFTCommand("VIEWZOOM(0.0,0.0,0.0,1.0,1.0);")
                    ExternalAppsManager.PostFTCommand("VIEWFIT;")
                End If

                Return True
            Catch ex As Exception
                DialogManager.Error(ex.Message, ExeName)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Macro-mode engraving: the digits 0 to 9 are placed at the picked point itself, one level
        ''' and one contour operation per digit, using the same level and naming rules as the digit
        ''' pass in Lettering. The dialog text is not engraved here.
        ''' </summary>
        Public Function LetteringMarco(mps As MacroConfig.AssParams) As Boolean

            Dim SelPnt As Point3D

            If SelectionManager.AskForPoint("请选择文字起始点：", Mastercam.IO.Types.PointMask.PointMaskAnyLocation, SelPnt) = False Then Return False


            Try
                Dim objCPlane As Mastercam.IO.View = ViewManager.CPlane

                If SearchManager.IsAnyGroups() = False Then
                    MachineDefManager.CreateMillMachineGroup()
                End If

                Dim SelTool As Tool = Nothing

                If SearchManager.IsAnyTools() Then
                    For Each Sttool As Tool In SearchManager.GetTools()
                        If Sttool.Number = mps._toolnumber Then
                            SelTool = Sttool
                            Exit For
                        End If
                    Next
                End If
                If SelTool Is Nothing Then
                    SelTool = TPTools.CreatOpTool(mps._tooltype, mps._toolnumber, mps._tooldim, {500, 5000, mps._toolRMP, mps._toolFeed}, 0)
                End If
                Dim new_group = GroupManager.NewGroup(GroupManager.GetActiveMachineGroup(), "刻字")

                Dim LetterParam2 As New GeometryUtility.Types.LetterCreationData
                ' The alignment value is cast straight to the enum, unlike Lettering, which maps
                ' only 1 to centred.
                LetterParam2.FontAlignment = CType(mps._letteralign, GeometryUtility.Types.FontAlignmentType)
                LetterParam2.FontHeight = mps._fontheight
                LetterParam2.FontMode = CType(LookupTables.IndexTables.CreateShiftedIndexMap()(mps._fonttype), GeometryUtility.Types.FontModeType)
                LetterParam2.FontRadius = 0
                LetterParam2.FontSpacing = mps._fontspacing
                LetterParam2.StartingPoint = SelPnt

                ' The digits all share the start point, so they overlap; they are kept apart only
                ' by level. For example, digit 3 goes to 13, or to 23 if 13 holds geometry.
                For i As Integer = 0 To 9
                    ' A level that holds earlier digits is passed over, ten at a time.
                    Dim level As Integer = 10 + i
                    Do While SearchManager.IsAnyGeometry(level)
                        level += 10
                    Loop
                    Dim _offsetLevel As Integer = i
                    LevelsManager.SetMainLevel(level)
                    LevelsManager.SetLevelName(level, CStr(i))
                    LetterParam2.LetterText = CStr(i)

                    If GeometryUtility.LetterCreationManager.CreateLetters(LetterParam2) Then
                        '进行挖槽加工；

                        Dim lst_Chain As Chain() = ChainManager.ChainAll(level)
                        Dim CutPs As AssocParams.cutParams
                        CutPs.cutdeap = mps._cutstep
                        CutPs.cutType = mps._cuttype
                        CutPs.zMax = MacroConfig.Get_Params()._zMax
                        CutPs.zMin = mps._zMin


                        Dim Tp As Mastercam.Operations.ContourOperation = TPContour.CreatTPContour(lst_Chain, SelTool, CutPs)
                        If Tp IsNot Nothing Then
                            ' This is the same mapping as in Lettering: digit 0 is named "10", and
                            ' digits 1 to 9 keep their own value.
                            If _offsetLevel = 0 Then _offsetLevel = 10
                            Tp.NCIName = CStr(_offsetLevel)
                            Tp.Name = i.ToString()
                            If Tp.Commit() Then
                                Tp.Regenerate()
                                Tp.Selected = True
                            End If

                        End If
                    End If
                Next

                ' The refresh and view fit run even when no digit produced an operation.
                OperationsManager.RefreshOperationsManager()
                ExternalAppsManager.PostFTCommand("VIEWZOOM(0.0,0.0,0.0,1.0,1.0);")
                ExternalAppsManager.PostFTCommand("VIEWFIT;")

                Return True
            Catch ex As Exception
                DialogManager.Error(ex.Message, ExeName)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns the key of the first pair whose value matches. If nothing matches,
        ''' FirstOrDefault yields a default pair, so the result is 0.
        ''' </summary>
        Public Function FindKey(dic As Dictionary(Of Integer, Integer), _value As Integer) As Integer

            Return dic.FirstOrDefault(Function(pair) pair.Value = _value).Key
        End Function

        ''' <summary>
        ''' Maps a numeric code to a Mastercam font mode. Code 5 and any unlisted code fall to
        ''' Outline, as does the default argument 6.
        ''' </summary>
        Public Function mcFontTypes(Optional _Value As Integer = 6) As GeometryUtility.Types.FontModeType

            Select Case _Value
                Case 1
                    Return GeometryUtility.Types.FontModeType.CircularOut_Arc

                Case 2
                    Return GeometryUtility.Types.FontModeType.CircularOut_Spline

                Case 3
                    Return GeometryUtility.Types.FontModeType.CircularOut_DoubleSpline

                Case 4
                    Return GeometryUtility.Types.FontModeType.CircularOut_Bspline

                Case 6
                    Return GeometryUtility.Types.FontModeType.Outline

                Case 7
                    Return GeometryUtility.Types.FontModeType.ConvexBead

                Case 8
                    Return GeometryUtility.Types.FontModeType.ConcaveBead

                Case 9
                    Return GeometryUtility.Types.FontModeType.NurbsLetters

                Case 10
                    Return GeometryUtility.Types.FontModeType.OldStyleSingleStroke

                Case 11
                    Return GeometryUtility.Types.FontModeType.OldStylePolyline

                Case 12
                    Return GeometryUtility.Types.FontModeType.Solid

                Case 13
                    Return GeometryUtility.Types.FontModeType.SingleStroke
                Case Else

                    Return GeometryUtility.Types.FontModeType.Outline
            End Select


        End Function

        ''' <summary>
        ''' Depth and cut settings passed together to TPContour.CreatTPContour; the lettering
        ''' routines fill every field before the call.
        ''' </summary>
        Public Structure cutParams
            Public zMax As Double
            Public zMin As Double
            Public cutType As Integer
            Public cutdeap As Double

        End Structure
    End Module

    ''' <summary>
    ''' NetHook entry point. Run guards against a second instance with a lock file, and Start drives
    ''' the dialog and picks the lettering path.
    ''' </summary>
    Public Class Main
        Inherits NetHook3App
        Public success As Mastercam.App.Types.MCamReturn = Mastercam.App.Types.MCamReturn.NoErrors
        Public failed As Mastercam.App.Types.MCamReturn = Mastercam.App.Types.MCamReturn.ErrorNoMessage

        ''' <summary>
        ''' The presence of this file in the shared directory marks a running instance; Run creates
        ''' it and deletes it.
        ''' </summary>
        Public Alone As String = System.IO.Path.Combine(SettingsManager.SharedDirectory, My.Resources.ONEKEY)

        ''' <summary>
        ''' Picks a start level, runs the settings script and shows the dialog. Then it runs macro
        ''' lettering or level contouring from the returned parameters. Any exception is shown in
        ''' full, and Start returns False.
        ''' </summary>
        Private Function Start() As Boolean
            Dim bolLevel As Boolean = False

            Try
                '检查起始点
                Dim mainLevel As Integer = CInt(IniFileInterop.IniFileApi.ReadIniValue("Level", My.Resources._MainLevelInt, "", IniFileInterop.IniFileApi.ConfigFilePath))

                ' The level read from the ini file is the base, and an empty ini value makes CInt
                ' throw into the catch. The step grows on each pass, so base 50 checks 50, 51, 53
                ' and 56, and so on. The first empty level becomes main.
                For i As Integer = 0 To 100
                    mainLevel += i
                    If SearchManager.IsAnyGeometry(mainLevel) = False Then
                        LevelsManager.SetMainLevel(mainLevel)
                        Exit For
                    End If
                Next
                ExternalAppsManager.RunVBScript(ScriptResources.SettingsFileWriter.WriteSettingsFile(My.Resources.ScriptFT, My.Resources._dataHead))

                ' bolLevel is True only if the chosen level holds geometry now, including the case
                ' where all 101 checks found geometry.
                If SearchManager.IsAnyGeometry(mainLevel) = True Then
                    LevelsManager.SetLevelName(mainLevel, My.Resources.LeverName)
                    bolLevel = True
                End If

                Dim _form As New Form2
                _form.ShowDialog()


                If _form.DialogResult = DialogResult.OK Then
                    Dim mps As MacroConfig.AssParams = _form.GetFormParms2()
                    ' The parameters are saved before the success check, so a failed dialog result
                    ' is stored too.
                    MacroConfig.Set_CfgParams(mps)

                    ' The empty-text message shows only when the text is missing; other failures
                    ' return silently.
                    If mps._success = False Then
                        If String.IsNullOrEmpty(mps._lettertext) Then DialogManager.Error(AssocParams._ErrorText2, "")
                        Return False
                    End If


                    ' Macro mode takes priority. Level contouring runs only when the start level
                    ' held geometry; otherwise nothing is machined.
                    If mps._letterBolMacro = True Then
                        LetteringMarco(mps)
                    ElseIf bolLevel = True Then
                        LetteringChainAll(mps, mainLevel)
                    End If

                    ' Toolpath display is turned off whenever the file has any operation, not just
                    ' ones made now.
                    If SearchManager.IsAnyOperations() = True Then
                        GraphicsManager.ToolpathDisplayOn = False
                    End If
                End If

                Return True

            Catch ex As Exception
                DialogManager.Error(ex.ToString, AppIdentity.PathInfo.AssemblyName)
                Return False
            End Try

        End Function

        Public Overrides Function Run(ByVal param As Integer) As Mastercam.App.Types.MCamReturn
            '刻字扩展最低支持Mastercam2018. 

            If AppIdentity.PathInfo.GetMajorVersion() < 20 Then
                ' The check runs before the lock file is created, so a refused version leaves no
                ' lock behind.
                Throw New Exception(_ErrorText4)
            End If

            If Not File.Exists(Alone) Then
                ' The returned stream is disposed at once, so the later File.Delete is not blocked
                ' by an open handle.
                File.Create(Alone).Dispose()
            Else

                ' A second launch only shows a notice and returns success without touching the
                ' lock file.
                DialogManager.OK(AppIdentity.PathInfo.AssemblyName & _ErrorText3, "")
                Return success
            End If

            ' Start catches its own exceptions and its result is ignored, so the lock file is
            ' removed on every normal return.
            Start()

            If File.Exists(Alone) Then File.Delete(Alone)


            Return success
        End Function

    End Class
End Namespace
