Option Compare Text

Imports Microsoft.Win32
Imports System.Windows
Imports EncodedStrings
Imports AppIdentity


Namespace IniFileInterop
''' <summary>
''' Thin wrappers over the kernel32 ANSI profile-string functions, plus string helpers. Left, Mid
''' and Right here take priority over the VB runtime functions of the same name inside this module.
''' </summary>
Module IniFileApi
#Region "ini文件读写、常用字符串处理"
    '使用Declare对Kernel32这个核心动态连接库,从中引用了GetPrivateProfileString这个方法.使用这个方法可以读取ini文件.

    Public Declare Function GetPrivateProfileStringA Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal p0 As String, ByVal p1 As String, ByVal p2 As String, ByVal p3 As String, ByVal p4 As Integer, ByVal p5 As String) As Integer
    Public Declare Function WritePrivateProfileStringA Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal p0 As String, ByVal p1 As String, ByVal p2 As String, ByVal p3 As String) As Integer

    ''' <summary>
    ''' Evaluated once, when the module is first used. It depends on PathInfo.BaseDataPath.
    ''' </summary>
    Public ConfigFilePath As String = PathInfo.BaseDataPath & StringTable.GetString(-1574368236 Xor -1574370572) & PathInfo.AssemblyName & StringTable.GetString(-(-390185158) Xor 390188576)

    '读取ini文件的值
    Public Function ReadIniValue(ByVal o As String, ByVal q As String, ByVal x As String, ByVal y As String) As String
        Dim z As String = Nothing
        ' LSet pads to 256 spaces so the API has a writable buffer. Longer values come back cut to
        ' fit that buffer.
        z = LSet(z, 256)
        GetPrivateProfileStringA(o, q, x, z, Len(z), y)
        ' Strings.Left is qualified so the VB runtime version is used, not this module's Left. The
        ' value is cut just before the first occurrence of the table string.
        Return Strings.Left(z, InStr(z, StringTable.GetString(1409259288 Xor 1409260010)) - 1)
    End Function
    '写入ini文件的值
    Public Function WriteIniValue(ByVal o As String, ByVal q As String, ByVal x As String, ByVal y As String) As Long
        ' Nonzero means the write succeeded; zero means it failed, and that throws.
        Dim z As Long = WritePrivateProfileStringA(o, q, x, y)
        If z = 0 Then Throw New System.ComponentModel.Win32Exception()
        Return z
    End Function
    '将字符串转换为布尔类型，数值1返回True，如果是其他值，返回False。
    Public Function IsTruthy(ByVal o As String) As Boolean
        Dim q As Boolean = False
        ' o must not be Nothing. IsNumeric(Nothing) is False, so ToUpper would then be called on
        ' Nothing.
        If IsNumeric(o) = False Then
            If String.Compare(o.ToUpper(), StringTable.GetString(1194582600 << 3 Xor 966728888)) = 0 Then
                Return True
            Else
                q = False
            End If
        Else
            ' CInt rounds to even, so "1.4" and "0.5" give False and True only for values that
            ' round to 1, e.g. "1.2".
            If CInt(o) = 1 Then
                Return True
            Else
                q = False
            End If
        End If
        Return q
    End Function


    '将Bool值转化为字符串。

    Public Function BoolToString(ByVal o As Boolean) As String
        If o Then
            Return StringTable.GetString((Not -1608121827) Xor 1608119066)
        Else
            Return StringTable.GetString(-427410701 Xor -427410215)
        End If
    End Function
    '判断字符串是否符合格式。
    Public Function MatchesPattern(ByVal o As String) As Boolean
        ' Like follows Option Compare Text at the top of the file, so this match ignores case.
        If Not o.ToUpper Like StringTable.GetString(-(1976013081) Xor -1976016871) Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function RemoveSpaces(ByVal o As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(o, StringTable.GetString(-656087664 >> 1 Xor -328041020), "")
    End Function

    Public Function RemoveDashes(ByVal o As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(o, StringTable.GetString(867074272 Xor 867078140), "")
    End Function

    Public Function RemoveSymbols(ByVal o As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(o, StringTable.GetString((Not -1608121827) Xor 1608118992), "")
    End Function


    '获取字符串左边N位长度的字符。
    Public Function Left(ByVal o As String, ByVal q As Integer) As String
        ' When q exceeds the length the result is empty, not truncated: Left("abc", 5) = "".
        If o.Length < q Then
            Return String.Empty
        Else
            Return o.Substring(0, q)
        End If
    End Function
    '获取字符串第N位之后的字符。
    Public Function Mid(ByVal o As String, ByVal q As Integer) As String
        ' Returns the text after the first q characters: Mid("abcd", 2) = "cd". When q equals the
        ' length the result is "".
        If o.Length < q Then
            Return String.Empty
        Else
            Return o.Substring(q)
        End If
    End Function
    '截留字符串中最后的N位长度的字符。
    Public Function Right(ByVal o As String, ByVal q As Integer) As String
        If o.Length < q Then
            Return String.Empty
        Else
            ' Right("abcd", 2) removes the first 2 characters and returns "cd".
            Return o.Remove(0, o.Length - q)
        End If
    End Function

#End Region

End Module
End Namespace
