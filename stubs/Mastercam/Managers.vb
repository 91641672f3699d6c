' Stand-in for the CAD/CAM host's NET-Hook API (the host is not to be had here): the managers
' and letter creation, answering from the in-memory drawing. What the host would show or run is
' written as one line on standard output; a picked point is read from standard input.
Imports System.Globalization
Imports System.IO
Imports Mastercam.Database
Imports Mastercam.GeometryUtility.Types
Imports Mastercam.Math

Namespace Mastercam.IO
Public Class View
End Class

Public Module ViewManager
    Public CPlane As New View
End Module

Public Module SelectionManager
    ''' <summary>
    ''' Reads "x y z" from standard input. An empty line or the end of input is a cancelled pick.
    ''' </summary>
    Public Function AskForPoint(prompt As String, mask As Types.PointMask, ByRef point As Point3D) As Boolean
        Console.WriteLine(prompt)
        Dim line As String = Console.ReadLine()
        If String.IsNullOrWhiteSpace(line) Then Return False
        Dim v As Double() = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)).ToArray()
        point = New Point3D(v(0), v(1), v(2))
        Return True
    End Function
End Module

Public Module SearchManager
    Public Function IsAnyGroups() As Boolean
        Return GroupList.Count > 0
    End Function

    Public Function IsAnyTools() As Boolean
        Return ToolList.Count > 0
    End Function

    Public Function GetTools() As Tool()
        Return ToolList.ToArray()
    End Function

    Public Function IsAnyGeometry(level As Integer) As Boolean
        Return EntityList.Any(Function(e) e.Level = level)
    End Function

    Public Function IsAnyOperations() As Boolean
        Return OperationList.Count > 0
    End Function
End Module

Public Module MachineDefManager
    Public Sub CreateMillMachineGroup()
        ActiveMachineGroup = New Group With {.Name = "Mill"}
        GroupList.Add(ActiveMachineGroup)
    End Sub
End Module

Public Module GroupManager
    Public Function GetActiveMachineGroup() As Group
        Return ActiveMachineGroup
    End Function

    Public Function NewGroup(parent As Group, name As String) As Group
        Dim g As New Group With {.Name = name, .Parent = parent}
        GroupList.Add(g)
        Return g
    End Function
End Module

Public Module LevelsManager
    Public Sub SetMainLevel(level As Integer)
        MainLevel = level
    End Sub

    Public Sub SetLevelName(level As Integer, name As String)
        LevelNames(level) = name
        Console.WriteLine("Level " & level & " named " & name)
    End Sub
End Module

Public Module ChainManager
    ''' <summary>
    ''' One chain per entity on the level.
    ''' </summary>
    Public Function ChainAll(level As Integer) As Chain()
        Return EntityList.Where(Function(e) e.Level = level).Select(Function(e) New Chain With {.Entity = e}).ToArray()
    End Function
End Module

Public Module OperationsManager
    Public Sub SelectAllOperations()
        For Each op In OperationList
            op.Selected = True
        Next
    End Sub

    ''' <summary>
    ''' The stand-in has no operations window to redraw.
    ''' </summary>
    Public Sub RefreshOperationsManager()
    End Sub
End Module

Public Module GraphicsManager
    Public ToolpathDisplayOn As Boolean = True
End Module

Public Module ExternalAppsManager
    Public Sub PostFTCommand(command As String)
        Console.WriteLine("FT command: " & command)
    End Sub

    Public Sub RunVBScript(file As String)
        Console.WriteLine("Script run: " & file)
    End Sub
End Module

Public Module DialogManager
    Public Sub [Error](message As String, title As String)
        Console.WriteLine("Error [" & title & "]: " & message)
    End Sub

    Public Sub OK(message As String, title As String)
        Console.WriteLine("OK [" & title & "]: " & message)
    End Sub
End Module

Public Module SettingsManager
    ''' <summary>
    ''' The stand-in's shared folder, made when first asked for.
    ''' </summary>
    Public ReadOnly Property SharedDirectory As String
        Get
            Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "nethook-shared")).FullName
        End Get
    End Property
End Module
End Namespace

Namespace Mastercam.IO.Types
Public Enum PointMask
    PointMaskAnyLocation
End Enum
End Namespace

Namespace Mastercam.GeometryUtility
Public Module LetterCreationManager
    ''' <summary>
    ''' One entity per non-blank character on the main level, each half a font height plus the
    ''' spacing to the right of the one before. Empty text creates nothing.
    ''' </summary>
    Public Function CreateLetters(data As LetterCreationData) As Boolean
        If String.IsNullOrEmpty(data.LetterText) Then Return False
        Dim advance As Double = 0.5 * data.FontHeight + data.FontSpacing
        For k As Integer = 0 To data.LetterText.Length - 1
            If Char.IsWhiteSpace(data.LetterText(k)) Then Continue For
            Dim at As New Point3D(data.StartingPoint.x + k * advance, data.StartingPoint.y, data.StartingPoint.z)
            EntityList.Add(New Entity With {.Level = MainLevel, .Letter = data.LetterText(k), .Position = at, .FontMode = data.FontMode})
        Next
        Return True
    End Function
End Module
End Namespace

Namespace Mastercam.GeometryUtility.Types
Public Enum FontAlignmentType
    LeftAligned = 0
    CenterAligned = 1
End Enum

''' <summary>
''' Numbered as the add-in's font settings number them.
''' </summary>
Public Enum FontModeType
    CircularOut_Arc = 1
    CircularOut_Spline = 2
    CircularOut_DoubleSpline = 3
    CircularOut_Bspline = 4
    Outline = 6
    ConvexBead = 7
    ConcaveBead = 8
    NurbsLetters = 9
    OldStyleSingleStroke = 10
    OldStylePolyline = 11
    Solid = 12
    SingleStroke = 13
End Enum

Public Class LetterCreationData
    Public FontAlignment As FontAlignmentType
    Public FontMode As FontModeType
    Public FontHeight, FontRadius, FontSpacing As Double
    Public LetterText As String
    Public StartingPoint As Point3D
End Class
End Namespace
