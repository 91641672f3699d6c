' Wraps the kernel32 ANSI profile functions to read and write INI values, and adds helpers that
' parse flags and cut or clean strings. ConfigFilePath is built from PathInfo.BaseDataPath and the
' assembly name, so PathInfo's fields initialise first. Option Compare Text makes the Like and
' InStr tests in this file ignore case; String.Compare is not affected by it.
Option Compare Text

Imports Microsoft.Win32
Imports System.Windows
Imports EncodedStrings
Imports AppIdentity


Namespace IniFileInterop
Module IniFileApi
#Region "ini文件读写、常用字符串处理"
    '使用Declare对Kernel32这个核心动态连接库,从中引用了GetPrivateProfileString这个方法.使用这个方法可以读取ini文件.

    Public Declare Function GetPrivateProfileStringA Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileStringA Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Evaluated once, when the module is first used. It depends on PathInfo.BaseDataPath.
    ''' </summary>
    Public ConfigFilePath As String = PathInfo.BaseDataPath & StringTable.GetString(-1574368236 Xor -1574370572) & PathInfo.AssemblyName & StringTable.GetString(-(-390185158) Xor 390188576)

    '读取ini文件的值
    Public Function ReadIniValue(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal filePath As String) As String
        Dim buffer As String = Nothing
        ' LSet pads Nothing out to 256 spaces, giving the fixed-size buffer that
        ' GetPrivateProfileStringA fills in place; longer values are cut to fit it.
        buffer = LSet(buffer, 256)
        GetPrivateProfileStringA(section, key, defaultValue, buffer, Len(buffer), filePath)
        ' Strings.Left is qualified so the runtime function runs instead of this module's own
        ' Left. The result is the buffer text before the first occurrence of a table string.
        Return Strings.Left(buffer, InStr(buffer, StringTable.GetString(1409259288 Xor 1409260010)) - 1)
    End Function
    '写入ini文件的值
    Public Function WriteIniValue(ByVal section As String, ByVal key As String, ByVal value As String, ByVal filePath As String) As Long
        ' Nonzero means the write succeeded; zero means it failed, and that throws.
        Dim result As Long = WritePrivateProfileStringA(section, key, value, filePath)
        ' The parameterless Win32Exception takes its code and message from the last Win32 error,
        ' which Declare functions record.
        If result = 0 Then Throw New System.ComponentModel.Win32Exception()
        Return result
    End Function
    '将字符串转换为布尔类型，数值1返回True，如果是其他值，返回False。
    Public Function IsTruthy(ByVal text As String) As Boolean
        Dim result As Boolean = False
        ' text must not be Nothing. IsNumeric(Nothing) is False, so ToUpper would then be called on
        ' Nothing.
        If IsNumeric(text) = False Then
            ' Non-numeric text is true only when its upper-cased form equals a table string
            ' exactly. Numeric text goes through CInt, which rounds half to even: "1.4" and "0.6"
            ' give True, "1.5" becomes 2 and gives False, and a number such as "1e10" overflows
            ' CInt and throws.
            If String.Compare(text.ToUpper(), StringTable.GetString(1194582600 << 3 Xor 966728888)) = 0 Then
                Return True
            Else
                result = False
            End If
        Else
            If CInt(text) = 1 Then
                Return True
            Else
                result = False
            End If
        End If
        Return result
    End Function


    '将Bool值转化为字符串。

    Public Function BoolToString(ByVal value As Boolean) As String
        If value Then
            Return StringTable.GetString((Not -1608121827) Xor 1608119066)
        Else
            Return StringTable.GetString(-427410701 Xor -427410215)
        End If
    End Function
    '判断字符串是否符合格式。
    Public Function MatchesPattern(ByVal text As String) As Boolean
        ' The upper-cased text is tested against a Like pattern from the table; Nothing throws on
        ' ToUpper.
        If Not text.ToUpper Like StringTable.GetString(-(1976013081) Xor -1976016871) Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function RemoveSpaces(ByVal text As String) As String
        ' These three helpers delete every match of a regular expression from the table; the
        ' pattern, not the name, decides which characters go.
        Return System.Text.RegularExpressions.Regex.Replace(text, StringTable.GetString(-656087664 >> 1 Xor -328041020), "")
    End Function

    Public Function RemoveDashes(ByVal text As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(text, StringTable.GetString(867074272 Xor 867078140), "")
    End Function

    Public Function RemoveSymbols(ByVal text As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(text, StringTable.GetString((Not -1608121827) Xor 1608118992), "")
    End Function


    '获取字符串左边N位长度的字符。
    Public Function Left(ByVal text As String, ByVal count As Integer) As String
        ' When count exceeds the length the result is empty, not truncated: Left("abc", 5) = "".
        If text.Length < count Then
            Return String.Empty
        Else
            Return text.Substring(0, count)
        End If
    End Function
    '获取字符串第N位之后的字符。
    Public Function Mid(ByVal text As String, ByVal count As Integer) As String
        ' Returns the text after the first count characters: Mid("abcd", 2) = "cd". When count equals the
        ' length the result is "".
        If text.Length < count Then
            Return String.Empty
        Else
            Return text.Substring(count)
        End If
    End Function
    '截留字符串中最后的N位长度的字符。
    Public Function Right(ByVal text As String, ByVal count As Integer) As String
        If text.Length < count Then
            Return String.Empty
        Else
            ' Remove drops the first Length - count characters: Right("abcd", 1) gives "d", and a
            ' count above the length gives "" rather than the whole text.
            Return text.Remove(0, text.Length - count)
        End If
    End Function

#End Region

End Module
End Namespace
