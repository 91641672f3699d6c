' Stand-in for the CAD/CAM host's NET-Hook API (the host is not to be had here): the add-in's
' entry type, its return codes, points, and the plain in-memory drawing that the other stand-in
' types read and change.
Imports Mastercam.Database
Imports Mastercam.Operations

Namespace Mastercam
Friend Module Drawing
    Friend MainLevel As Integer = 1
    Friend ReadOnly LevelNames As New Dictionary(Of Integer, String)
    Friend ReadOnly EntityList As New List(Of Entity)
    Friend ReadOnly ToolList As New List(Of Tool)
    Friend ReadOnly GroupList As New List(Of Group)
    Friend ActiveMachineGroup As Group
    Friend ReadOnly OperationList As New List(Of ContourOperation)

    ''' <summary>
    ''' Empties the drawing, as a new file would be.
    ''' </summary>
    Friend Sub Clear()
        MainLevel = 1
        LevelNames.Clear()
        EntityList.Clear()
        ToolList.Clear()
        GroupList.Clear()
        ActiveMachineGroup = Nothing
        OperationList.Clear()
    End Sub
End Module
End Namespace

Namespace Mastercam.App
Public MustInherit Class NetHook3App
    Public MustOverride Function Run(param As Integer) As Types.MCamReturn
End Class
End Namespace

Namespace Mastercam.App.Types
Public Enum MCamReturn
    NoErrors
    ErrorNoMessage
End Enum
End Namespace

Namespace Mastercam.Math
Public Structure Point3D
    Public x, y, z As Double

    Public Sub New(x As Double, y As Double, z As Double)
        Me.x = x
        Me.y = y
        Me.z = z
    End Sub
End Structure
End Namespace
