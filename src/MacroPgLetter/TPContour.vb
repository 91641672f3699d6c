' Builds a Mastercam contour operation from chains, a tool and a cutParams record. CreatTPContour
' assembles it from small private builders that each return one parameter object, and copies
' feeds, spindle speed and offsets from the tool. It then uses cutType to choose between depth
' cuts and ramping. Any exception is shown in an error dialog and Nothing is returned, so callers
' must check the result.
Imports System.Text
Imports Mastercam.App.Types
Imports Mastercam.Database.Types
Imports Mastercam.IO.Types
Imports Mastercam.GeometryUtility
Imports Mastercam.Math
Imports Mastercam.IO
Imports Mastercam.Database
Imports Mastercam.Math.Utility
Imports Mastercam.Support
Imports Mastercam.Operations
Imports Mastercam.Tools
Imports Mastercam.Operations.Types
Imports Mastercam.IOLib
Imports Mastercam.App
Imports EncodedStrings


Namespace MacroPgLetter
Public Module TPContour
    '创建轮廓加工
    Public Function CreatTPContour(ByVal ChainArray As Chain(), ByVal opTool As Tool, ByVal cutPara As AssocParams.cutParams) As ContourOperation
        Try
            Dim Operation As New ContourOperation()
            ' zMax becomes the absolute clearance height and zMin the absolute final depth; top of
            ' stock takes LinkPare's default of 0.1.
            Operation.Linking = LinkPare(False, cutPara.zMax, cutPara.zMin)
            Operation.CutterComp = CutterCompPara()
            Operation.CutParams = ContourCutPara(cutPara.cutType)
            Operation.LeadInOut = LeadInOutPara(False, False)
            Operation.MultiPass = MultiPassPara(False)
            Operation.OperationTool = opTool
            '刀具参数设置的应用设置
            Operation.PlungeRate = opTool.PlungeFeed
            Operation.RetractRate = opTool.RetractFeed
            Operation.FeedRate = opTool.Feed    '进给设置默认
            Operation.SpindleSpeed = opTool.RPM
            Operation.DiameterOffset = opTool.DiameterOffset
            Operation.LengthOffset = opTool.LengthOffset
            '粗加工和精加工通过传入参数来更改
            '设置深度分层和斜向下刀
            With Operation
                ' cutType 1 turns on depth cuts with cutdeap as the maximum rough step. cutType 2
                ' keeps depth cuts off and ramps down in a zigzag to cutdeap instead. Any other
                ' value leaves DepthCuts and Ramp as a new ContourOperation has them.
                If cutPara.cutType = 1 Then
                    '轮廓加工深度分层
                    '限定深度分层 false 时可以不设置
                    .DepthCuts = DepthCutsPara(True, cutPara.cutdeap)
                End If
                If cutPara.cutType = 2 Then
                    .DepthCuts = DepthCutsPara()
                    .Ramp = RampPara(cutPara.cutdeap)
                End If
                '设置轮廓特征
                .SetChainArray(ChainArray)
            End With
            Return Operation
        Catch ex As Exception
            DialogManager.Error(ex.Message, StringTable.GetString(1409259288 Xor 1409260650))
            Return Nothing
        End Try
    End Function

#Region "轮廓工序参数"
    '参数:1-粗加工，2-补正再加工，其他-粗精加工



    Private Function ContourCutPara(Optional ByVal cutType As Integer = 0) As ContourCutParams
        ' Only cutType = 2 changes the subtype. 1 and every other value both give subtype 0.
        Dim subtype As Integer = 0                   'Rough & Finish 
        If cutType = 1 Then
            subtype = 0          'Rough加工
        End If
        If cutType = 2 Then
            subtype = 4   '再加工的補正再加工
        End If
        ' Stock left on walls and floors is always zero here, since LeaveStockPara is called with
        ' no arguments.
        Return New ContourCutParams() With {.ContourSubtype = subtype, .LeaveStock = LeaveStockPara()}
    End Function

    Private Function LeaveStockPara(Optional ByVal onWalls As Double = 0, Optional ByVal onFloors As Double = 0) As LeaveStockParams
        Return New LeaveStockParams() With {.OnWalls = onWalls, .OnFloors = onFloors}
    End Function
#End Region


    '设定加工深度
    Private Function LinkPare(keepDefaults As Boolean, clearance As Double, depth As Double, Optional topStock As Double = 0.1) As LinkingParams
        Dim linking As New LinkingParams()
        ' CreatTPContour always passes False. When keepDefaults is True, clearance, retract and
        ' feed plane keep the LinkingParams defaults.
        If Not keepDefaults Then
            linking.Clearance = clearance
            linking.ClearanceIncremental = False
            linking.ClearanceOn = True
            linking.ClearanceStartEndOnly = False
            ' Only clearance follows the caller; retract is a fixed absolute 2.0 and the feed
            ' plane a fixed incremental 1.0.
            linking.Retract = 2.0
            linking.RetractIncremental = False
            linking.RetractOn = True
            linking.RapidRetractOn = True
            linking.FeedPlane = 1.0
            linking.FeedPlaneIncremental = True
        End If
        ' Top of stock defaults to 0.1, absolute. Depth is also absolute.
        linking.TopStock = topStock
        linking.TopStockIncremental = False
        linking.Depth = depth
        linking.DepthIncremental = False
        Return linking
    End Function
    '补偿参数
    Private Function CutterCompPara(Optional ByVal compType As Integer = 4) As CutterCompParams
        ' Direction is always right; only the type can be changed, and CreatTPContour never
        ' changes it.
        Return New CutterCompParams() With {.Type = compType, .Direction = CutterCompDir.CutterCompRight, .Optimize = False, .RollCorners = Nothing, .ToTip = True}
    End Function

    ''' <summary>
    ''' The ramp always zigzags and finishes with a pass at full depth; only the depth varies.
    ''' </summary>
    Private Function RampPara(Optional ByVal depth As Double = Nothing) As RampParams
        ' When depth is omitted, Nothing gives a ramp depth of 0.0.
        Return New RampParams() With {.MotionType = RampMotionType.ZigZag, .Depth = depth, .PassAtFinalDepth = True}
    End Function


    '『倒角参数』

    Private Function ChamferPara(Optional ByVal o As Double = 0.3) As ChamferParams
        ' Depth and tool-tip offset are fixed at 1; only the chamfer width follows the argument,
        ' 0.3 by default.
        Return New ChamferParams() With {.Depth = 1, .ToolTipOffset = 1, .Width = o}
    End Function

    Private Function RemachiningPara(Optional ByVal o As Integer = 0) As ContourRemachiningParams
        ' The integer argument is stored as the remaining-stock method unchanged, and stock
        ' display is off.
        Return New ContourRemachiningParams() With {.DisplayStock = False, .RemainingStockMethod = o}
    End Function

    Private Function MultiPassPara(Optional ByVal enabled As Boolean = False) As MultiPassParams
        Return New MultiPassParams() With {.Enabled = enabled}
    End Function

    Private Function DepthCutsPara(Optional ByVal Enabled As Boolean = False, Optional ByVal MaxRoughStep As Double = Nothing) As ContourDepthCutsParams
        ' Called with no arguments for cutType 2, this gives depth cuts disabled with a maximum
        ' rough step of 0.0.
        Return New ContourDepthCutsParams() With {.Enabled = Enabled, .MaxRoughStep = MaxRoughStep}
    End Function


    Private Function LeadInOutPara(Optional Enabled As Boolean = False, Optional EntryitAtMidpoint As Boolean = False) As LeadInOutParams
        Dim leadInOut As LeadInOutParams = New LeadInOutParams
        ' CreatTPContour always passes False, so only this disabled branch runs there and the
        ' other fields keep their defaults.
        If Enabled = False Then
            leadInOut.Enabled = False
            Return leadInOut
        Else
            Dim LiO As New LeadInOutEntryExitParams
            LiO.Enabled = True
            LiO.EnterFirstOrExitLastOnly = False
            LiO.UsePoint = False
            LiO.UsePointDepth = False
            ' The enabled branch uses an entry/exit arc of radius 1 sweeping 90 degrees with a
            ' line length of 2, and leaves contour extension off.
            LiO.ArcRadius = 1
            LiO.ArcSweep = 90
            LiO.LineLength = 2
            LiO.RampHeight = 0
            LiO.UseFeedOverride = False
            Dim Cntr As New ExtendShortenContourParams
            Cntr.Enabled = False
            Cntr.Extend = True
            Cntr.Length = 1
            leadInOut.Enabled = Enabled
            leadInOut.EnterAtMidPt = EntryitAtMidpoint
            leadInOut.GougeCheck = True
            leadInOut.OverLap = 0
            ' One ExtendShortenContourParams object serves as both start and end, and one
            ' entry/exit object as both Entry and Exit, so both ends get identical settings.
            leadInOut.ContourStart = Cntr
            leadInOut.ContourEnd = Cntr
            leadInOut.Entry = LiO
            leadInOut.Exit = LiO
            Return leadInOut
        End If
    End Function

End Module
End Namespace
