' Stand-in for the CAD/CAM host's NET-Hook API (the host is not to be had here): the contour
' operation and its parameter sets, kept in the in-memory drawing.
Imports Mastercam.Database
Imports Mastercam.Operations.Types

Namespace Mastercam.Operations
Public Class ContourOperation
    Public Name, NCIName As String
    Public Selected As Boolean
    Public OperationTool As Tool
    Public PlungeRate, RetractRate, FeedRate, SpindleSpeed As Double
    Public DiameterOffset, LengthOffset As Integer
    Public Linking As LinkingParams
    Public CutterComp As CutterCompParams
    Public CutParams As ContourCutParams
    Public LeadInOut As LeadInOutParams
    Public MultiPass As MultiPassParams
    Public DepthCuts As New ContourDepthCutsParams
    Public Ramp As New RampParams
    Friend Chains As Chain() = {}

    Public Sub SetChainArray(chains As Chain())
        Me.Chains = chains
    End Sub

    ''' <summary>
    ''' Adds the operation to the drawing once.
    ''' </summary>
    Public Function Commit() As Boolean
        If Not OperationList.Contains(Me) Then OperationList.Add(Me)
        Console.WriteLine("Operation " & Name & " (NCI " & NCIName & ", " & Chains.Length & " chains) committed")
        Return True
    End Function

    ''' <summary>
    ''' A toolpath is made only for a committed operation with a tool and chains.
    ''' </summary>
    Public Function Regenerate() As Boolean
        ' Regenerate here computes no toolpath. It only checks that the operation was committed
        ' and has a tool and at least one chain.
        Return OperationList.Contains(Me) AndAlso OperationTool IsNot Nothing AndAlso Chains.Length > 0
    End Function
End Class
End Namespace

Namespace Mastercam.Operations.Types
Public Enum CutterCompDir
    CutterCompRight
End Enum

Public Enum CutterCompRollCorners
    None
End Enum

Public Enum RampMotionType
    ZigZag = 1
End Enum

Public Class LinkingParams
    Public Clearance, Retract, FeedPlane, TopStock, Depth As Double
    Public ClearanceIncremental, ClearanceOn, ClearanceStartEndOnly, RetractIncremental, RetractOn,
           RapidRetractOn, FeedPlaneIncremental, TopStockIncremental, DepthIncremental As Boolean
End Class

Public Class CutterCompParams
    Public Type As Integer
    Public Direction As CutterCompDir
    Public Optimize, ToTip As Boolean
    Public RollCorners As CutterCompRollCorners
End Class

Public Class LeaveStockParams
    Public OnWalls, OnFloors As Double
End Class

Public Class ContourCutParams
    Public ContourSubtype As Integer
    Public LeaveStock As LeaveStockParams
End Class

Public Class RampParams
    Public MotionType As RampMotionType
    Public Depth As Double
    Public PassAtFinalDepth As Boolean
End Class

Public Class ChamferParams
    Public Depth, ToolTipOffset, Width As Double
End Class

Public Class ContourRemachiningParams
    Public DisplayStock As Boolean
    Public RemainingStockMethod As Integer
End Class

Public Class MultiPassParams
    Public Enabled As Boolean
End Class

Public Class ContourDepthCutsParams
    Public Enabled As Boolean
    Public MaxRoughStep As Double
End Class

Public Class ExtendShortenContourParams
    Public Enabled, Extend As Boolean
    Public Length As Double
End Class

Public Class LeadInOutEntryExitParams
    Public Enabled, EnterFirstOrExitLastOnly, UsePoint, UsePointDepth, UseFeedOverride As Boolean
    Public ArcRadius, ArcSweep, LineLength, RampHeight As Double
End Class

Public Class LeadInOutParams
    Public Enabled, EnterAtMidPt, GougeCheck As Boolean
    Public OverLap As Double
    Public ContourStart, ContourEnd As ExtendShortenContourParams
    Public Entry, [Exit] As LeadInOutEntryExitParams
End Class
End Namespace
