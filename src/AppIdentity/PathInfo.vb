' Resolves the program's name, folders and data paths once, as module fields that initialise in
' declaration order. The documents root comes from a registry value and falls back to the common
' documents folder. BaseDataPath and FullDataPath then each append a table string to the field
' above them, so every path field must stay below the field it reads.
Imports System.IO
Imports EncodedStrings

Namespace AppIdentity
Friend Module PathInfo
    Public AssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
    Public AssemblyDirectory As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Public LocalAppDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Public DocumentsRoot As String = ReadDocumentsFolder()
    Public BaseDataPath As String = DocumentsRoot & StringTable.GetString(144599884 Xor 144604124)
    Public FullDataPath As String = BaseDataPath & StringTable.GetString(-(-1520255274) Xor 1520259456)

    '读取共享文档目录，目录不存在时使用公共文档目录
    Public Function ReadDocumentsFolder() As String
        Dim folder As String = String.Empty
        Try
            Dim keyPath As String = StringTable.GetString(315484114 Xor 315488020)
            ' A missing key or value throws, and the public documents folder is used as well.
            folder = My.Computer.Registry.LocalMachine.OpenSubKey(keyPath).GetValue(StringTable.GetString(-815354655 Xor -815350347)).ToString()
            If Not Directory.Exists(folder) Then
                folder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
            End If
        Catch ex As Exception
            folder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
        End Try
        Return folder
    End Function

    ''' <summary>
    ''' Reads the file major version of the running process's main executable, which can differ from
    ''' this assembly's own version.
    ''' </summary>
    Public Function GetMajorVersion() As Integer
        Return Process.GetCurrentProcess().MainModule.FileVersionInfo.FileMajorPart
    End Function
End Module
End Namespace
