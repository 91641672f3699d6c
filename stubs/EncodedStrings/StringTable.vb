' Stand-in for the program's hidden string table. It decodes nothing: each id gives a placeholder
' made from the id alone, so distinct ids give distinct values and no hidden text appears.
Namespace EncodedStrings
Public Class StringTable
    Public Shared Function GetString(id As Integer) As String
        Return "#" & id.ToString()
    End Function
End Class
End Namespace
