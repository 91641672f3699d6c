' Creates an UndefinedTool whose diameter comes from a ToolSizeParams value and fills every other
' setting with fixed values. It reuses the drill and mill attribute builders from TPTools and
' commits the tool to the current file.
Imports Mastercam.IO
Imports Mastercam.Database.Tool

Imports Mastercam.Database.Types

Imports Mastercam.Tools
Namespace ToolCreation
Module ToolFactory
    '创建未定义类型的刀具
    Private Function CreateUndefinedTool(ByVal o As ToolSizeParams) As Boolean
        Dim q As New UndefinedTool
        q.Chuck = ""
        q.Coolant = CoolantMode.All
        q.CornerRadius = 0
        q.Diameter = o.Diameter
        ' Unlike CreatOpTool, the offsets do not follow the tool number: number 1 gets diameter
        ' offset 4 and length offset 1.
        q.DiameterOffset = 4
        q.DrillToolAttributes = MacroPgLetter._DrillToolSpecificAttribs(o.Diameter)
        q.Feed = 500
        q.FileName = ""
        q.FluteLength = 20
        q.Flutes = 4
        q.HolderDia = 20
        q.HolderLength = 25
        q.IsMetric = True
        q.Length = 30
        q.LengthOffset = 1
        q.LevelNumber = 1
        q.Material = 1
        q.MatlFeedPerTooth = 0.02
        q.MatlSFM = 0.08
        q.MfgToolCode = ""
        q.MillToolAttributes = MacroPgLetter._MillToolAttributes(o.Diameter)
        q.Name = ""
        q.Number = 1
        q.PilotDia = 0
        q.PlungeFeed = 500
        q.RadiusType = 0
        q.RetractFeed = 5000
        q.RPM = 6000
        q.ShankDia = 20
        q.ShoulderDia = 20
        q.ShoulderLength = 10
        q.SpindleRotation = 0
        q.TaperLength = 10
        q.Threads = 0.5
        q.TipAngle = 118
        q.ToolDisplay = 0
        ' The caller receives only Commit's Boolean result, not the tool.
        Return q.Commit()
    End Function

    Public Structure ToolSizeParams
        Dim Diameter As Double
        Dim Length As Double
    End Structure
End Module
End Namespace
