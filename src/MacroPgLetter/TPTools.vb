' Supplies the tool side of the macro: a lookup from tool type names to indexes, default drill and
' mill attribute builders, and CreatOpTool. CreatOpTool picks a Mastercam tool class by number,
' sets size, numbering and feeds, and commits the tool to the current file. CreatTPContour later
' copies that tool's feeds and offsets into the operation.
Imports System.Collections.Generic
Imports System.Text
Imports Mastercam.App.Types
Imports Mastercam.Database.Types
Imports Mastercam.IO.Types
Imports Mastercam.GeometryUtility
Imports Mastercam.Math
Imports Mastercam.IO
Imports Mastercam.Database
Imports Mastercam.Database.Tool
Imports Mastercam.Math.Utility
Imports Mastercam.Support
Imports Mastercam.Operations
Imports Mastercam.Tools
Imports Mastercam.Operations.Types
Imports System.Reflection
Imports Mastercam.IOLib
Imports Mastercam.App
Imports EncodedStrings

Namespace MacroPgLetter
Public Module TPTools

    'Tool Type Function:
    Public Function mcTools() As Dictionary(Of String, Integer)
        ' Each table string's array position becomes its value, so the thirty names map to 0
        ' through 29 in order. A new dictionary is built on every call, and a repeated name would
        ' make Dictionary.Add throw ArgumentException.
        Dim strs As String() = New String() {StringTable.GetString(-302125409 Xor -302128687), StringTable.GetString(-999221117 Xor -999221285), StringTable.GetString(444588158 Xor 444591900), StringTable.GetString(-362056292 Xor -77921582 Xor 288389154), StringTable.GetString(-(-390185158) Xor 390188978), StringTable.GetString(1194582600 << 3 Xor 966729022), StringTable.GetString(396569987 Xor 396567051), StringTable.GetString(-(-2023036603) Xor 2023037227), StringTable.GetString(-(-444713179) Xor 444712771), StringTable.GetString(-1583470923 Xor -1583470319), StringTable.GetString(-1379262713 Xor -1379266377), StringTable.GetString(-256390315 Xor -256391959), StringTable.GetString(1404337200 Xor 1404335092), StringTable.GetString(-258559458 Xor -258556464), StringTable.GetString(-358675108 Xor -358677884), StringTable.GetString(-630742600 << 6 Xor -1712823838), StringTable.GetString(2055402565 - 1629785584 Xor 425617829), StringTable.GetString(657591125 Xor 657589417), StringTable.GetString(-256390315 Xor -256386221), StringTable.GetString(-550021189 Xor -550025297), StringTable.GetString(184195494 Xor 184191416), StringTable.GetString(-(463551582) Xor -463547516), StringTable.GetString(551560622 Xor 551564700), StringTable.GetString(1882563538 Xor 1882567662), StringTable.GetString(1409259288 Xor 1409255248), StringTable.GetString(547199726 Xor 547195578), StringTable.GetString(-(1268956106) Xor -1268951978), StringTable.GetString(-1070163178 >> 2 Xor -267536727), StringTable.GetString(-256390315 Xor -256386259), StringTable.GetString(7415506 Xor 7419478)}
        Dim dict As New Dictionary(Of String, Integer)()
        Dim i As Integer = 0
        While i <= strs.Length - 1
            dict.Add(strs(i), i)
            i += 1
        End While
        Return dict
    End Function

    '钻头的属性参数设置
    Public Function _DrillToolSpecificAttribs(ByVal Dia As Double) As DrillToolSpecificAttribs
        ' Peck depths scale with the diameter: for Dia 10, Peck1 is 1.0 and Peck2 is 4.0. Chip
        ' break and peck clearance stay at 1.0, and the cycle is always pecking.
        Return New DrillToolSpecificAttribs() With {.ChipBreak = 1.0, .DrillCycle = DrillCycleType.Pecking, .Dwell = 0.0, .Peck1 = 0.1 * Dia, .Peck2 = 0.4 * Dia, .PeckClear = 1.0}

    End Function
    '铣刀具的属性参数设置
    Public Function _MillToolAttributes(ByVal Dia As Double) As MillToolSpecificAttribs
        ' Every call returns the same fixed rough and finish values, whatever the diameter.
        Return New MillToolSpecificAttribs() With {.CapableOf = MillCutterCapableOf.General, .FinishXY = 60, .FinishZ = 5, .RoughXY = 80, .RoughZ = 30}
    End Function

    '刀具参数录入
    '参数1：0-TTI刀具类型；
    '参数2：1-刀具编号；
    '参数3：2-刀具的直径；
    '参数4：3-刀具的加工参数设置：4个数值的数组 
    '默认数值 {500,5000,6000,1000}
    '参数5：4-刀具的角半径。
    Public Function CreatOpTool(ByVal _TTI As Integer, ByVal _Num As Integer,
                                ByVal _Dia As Double, ByVal _Feeds As Double(), Optional _rad As Double = 0) As Tool
        ' Any feed array whose length is not four is replaced by the defaults, and a Nothing array
        ' throws on Length. The order is plunge, retract, RPM, feed, so the defaults give plunge
        ' 500, retract 5000, 6000 RPM and feed 1000.
        If _Feeds.Length <> 4 Then _Feeds = {500, 5000, 6000, 1000}
        Dim tempTool As Tool
        ' Numbers 1 to 25 each select one tool class; 0, negatives and anything above 25 give an
        ' UndefinedTool, which still receives all the settings below.
        Select Case _TTI
            Case 1
                tempTool = New CenterDrillTool()
            Case 2
                tempTool = New SpotDrillTool()
            Case 3
                tempTool = New DrillTool()
            Case 4
                tempTool = New TapRHTool()

            Case 5
                tempTool = New TapLHTool()

            Case 6
                tempTool = New ReamerTool()

            Case 7
                tempTool = New BoreTool()

            Case 8
                tempTool = New CounterBoreTool()

            Case 9
                tempTool = New CounterSinkTool()
            Case 10
                tempTool = New EndMillFlatTool()
            Case 11
                tempTool = New EndMillSphericalTool()
            Case 12
                tempTool = New ChamferMillTool()
            Case 13
                tempTool = New FaceMillTool()
            Case 14
                tempTool = New SlotMillTool()
            Case 15
                tempTool = New RadiusMillTool()
            Case 16
                tempTool = New DoveMillTool()
            Case 17
                tempTool = New TaperedMillTool()
            Case 18
                tempTool = New LollipopMillTool()
            Case 19
                tempTool = New EndMillBullnoseTool()

            Case 20
                tempTool = New BlockDrillTool()

            Case 21
                tempTool = New EngraveTool()

            Case 22
                tempTool = New BradPointDrillTool()

            Case 23
                tempTool = New HighFeedMillTool()

            Case 24
                tempTool = New ThreadMillTool()

            Case 25
                tempTool = New BarrelMillTool()

            Case Else
                tempTool = New UndefinedTool()
        End Select
        tempTool.Diameter = _Dia '刀具直径
        tempTool.CornerRadius = _rad      '刀具角半径

        ' Every tool gets full coolant and metric units, whatever its type.
        tempTool.Coolant = CoolantMode.All
        tempTool.IsMetric = True

        ' The tool number is reused as both diameter and length offset, so tool 3 gets offset 3
        ' for both.
        tempTool.Number = _Num
        tempTool.DiameterOffset = _Num
        tempTool.LengthOffset = _Num

        tempTool.PlungeFeed = _Feeds(0)
        tempTool.RetractFeed = _Feeds(1)
        tempTool.RPM = _Feeds(2)
        tempTool.Feed = _Feeds(3)

        '向文件中添加刀具
        tempTool.Commit()
        Return tempTool
    End Function
End Module
End Namespace
