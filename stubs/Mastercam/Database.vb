' Stand-in for the CAD/CAM host's NET-Hook API (the host is not to be had here): geometry,
' chains, groups and tools of the in-memory drawing.
Imports Mastercam.Database.Types
Imports Mastercam.GeometryUtility.Types
Imports Mastercam.Math

Namespace Mastercam.Database
''' <summary>
''' One letter's geometry on a level.
''' </summary>
Friend Class Entity
    Friend Level As Integer
    Friend Letter As Char
    Friend Position As Point3D
    Friend FontMode As FontModeType
End Class

Public Class Chain
    Friend Entity As Entity
End Class

Public Class Group
    Public Name As String
    Public Parent As Group
End Class

Public Class Tool
    Public Number, DiameterOffset, LengthOffset As Integer
    Public Diameter, CornerRadius, PlungeFeed, RetractFeed, RPM, Feed As Double
    Public Coolant As CoolantMode
    Public IsMetric As Boolean
    Public Name, Chuck, FileName, MfgToolCode As String
    Public FluteLength, HolderDia, HolderLength, Length, MatlFeedPerTooth, MatlSFM, PilotDia, ShankDia,
           ShoulderDia, ShoulderLength, TaperLength, Threads, TipAngle As Double
    Public Flutes, LevelNumber, Material, RadiusType, SpindleRotation, ToolDisplay As Integer
    Public DrillToolAttributes As DrillToolSpecificAttribs
    Public MillToolAttributes As MillToolSpecificAttribs

    ''' <summary>
    ''' Adds the tool to the drawing's tool list once.
    ''' </summary>
    Public Function Commit() As Boolean
        ' Commit here only adds the tool to an in-memory list, once, and prints a line. It always
        ' returns True, so no tool commit fails under this stub.
        If Not ToolList.Contains(Me) Then ToolList.Add(Me)
        Console.WriteLine("Tool " & Number & " committed")
        Return True
    End Function
End Class
End Namespace

Namespace Mastercam.Database.Types
Public Enum CoolantMode
    All
End Enum

Public Enum DrillCycleType
    Pecking
End Enum

Public Enum MillCutterCapableOf
    General
End Enum

Public Class DrillToolSpecificAttribs
    Public ChipBreak, Dwell, Peck1, Peck2, PeckClear As Double
    Public DrillCycle As DrillCycleType
End Class

Public Class MillToolSpecificAttribs
    Public CapableOf As MillCutterCapableOf
    Public FinishXY, FinishZ, RoughXY, RoughZ As Double
End Class
End Namespace

Namespace Mastercam.Tools
Public Class CenterDrillTool : Inherits Database.Tool : End Class
Public Class SpotDrillTool : Inherits Database.Tool : End Class
Public Class DrillTool : Inherits Database.Tool : End Class
Public Class TapRHTool : Inherits Database.Tool : End Class
Public Class TapLHTool : Inherits Database.Tool : End Class
Public Class ReamerTool : Inherits Database.Tool : End Class
Public Class BoreTool : Inherits Database.Tool : End Class
Public Class CounterBoreTool : Inherits Database.Tool : End Class
Public Class CounterSinkTool : Inherits Database.Tool : End Class
Public Class EndMillFlatTool : Inherits Database.Tool : End Class
Public Class EndMillSphericalTool : Inherits Database.Tool : End Class
Public Class ChamferMillTool : Inherits Database.Tool : End Class
Public Class FaceMillTool : Inherits Database.Tool : End Class
Public Class SlotMillTool : Inherits Database.Tool : End Class
Public Class RadiusMillTool : Inherits Database.Tool : End Class
Public Class DoveMillTool : Inherits Database.Tool : End Class
Public Class TaperedMillTool : Inherits Database.Tool : End Class
Public Class LollipopMillTool : Inherits Database.Tool : End Class
Public Class EndMillBullnoseTool : Inherits Database.Tool : End Class
Public Class BlockDrillTool : Inherits Database.Tool : End Class
Public Class EngraveTool : Inherits Database.Tool : End Class
Public Class BradPointDrillTool : Inherits Database.Tool : End Class
Public Class HighFeedMillTool : Inherits Database.Tool : End Class
Public Class ThreadMillTool : Inherits Database.Tool : End Class
Public Class BarrelMillTool : Inherits Database.Tool : End Class
Public Class UndefinedTool : Inherits Database.Tool : End Class
End Namespace
