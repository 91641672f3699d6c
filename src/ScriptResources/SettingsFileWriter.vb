' Makes sure a .tf font definition file exists in the fonts folder under the shared settings
' directory. It returns the file's full path, or an empty string when writing fails.
Imports Microsoft.VisualBasic.FileIO
Imports Mastercam.IO
Imports System.IO
Imports System.Text

Namespace ScriptResources
Module SettingsFileWriter
    Public Function WriteSettingsFile(sfontName As String, sfontDefine As String) As String
        Dim sPathValue As String = Path.Combine(SettingsManager.SharedDirectory, "fonts")
        If Not Directory.Exists(sPathValue) Then
            Directory.CreateDirectory(sPathValue)
        End If

        Dim sFullFile As String = Path.Combine(sPathValue, sfontName + ".tf")
        ' An existing file is returned untouched, so a changed sfontDefine for the same name never
        ' reaches disk.
        If File.Exists(sFullFile) Then
            Return sFullFile
        End If

        Try

            Dim w As New StreamWriter(sFullFile, False, Encoding.Default)

            ' The file holds a [FONT] header, a comment line, the definition wrapped in tabs, and
            ' [END].
            w.WriteLine("[FONT]")
            w.WriteLine(";  MAG - P - DL - I" + vbTab + "MAG - P - DL - I")
            w.WriteLine(vbTab + sfontDefine + vbTab)
            w.WriteLine("[END]")
            w.Close()
            If File.Exists(sFullFile) Then
                Return sFullFile
            Else
                Return String.Empty
            End If
        Catch
            Return String.Empty
        End Try
    End Function

End Module
End Namespace
