Namespace My.Resources
''' <summary>
''' The values of Resources.resx, by name.
''' </summary>
<HideModuleName()>
Friend Module Resources
    Private ReadOnly Manager As New Global.System.Resources.ResourceManager("My.Resources.Resources", GetType(Resources).Assembly)

    ' Name of the single-instance lock file in the shared directory.
    Friend ReadOnly Property ONEKEY As String
        Get
            Return Manager.GetString("ONEKEY")
        End Get
    End Property

    ' Key under [Level] in the settings file that names the first level to try.
    Friend ReadOnly Property _MainLevelInt As String
        Get
            Return Manager.GetString("_MainLevelInt")
        End Get
    End Property

    ' Font name: the font file is fonts/<ScriptFT>.tf.
    Friend ReadOnly Property ScriptFT As String
        Get
            Return Manager.GetString("ScriptFT")
        End Get
    End Property

    ' The font row written under the font file's header.
    Friend ReadOnly Property _dataHead As String
        Get
            Return Manager.GetString("_dataHead")
        End Get
    End Property

    ' Name given to the level that holds the geometry.
    Friend ReadOnly Property LeverName As String
        Get
            Return Manager.GetString("LeverName")
        End Get
    End Property
End Module
End Namespace
