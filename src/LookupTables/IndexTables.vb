Namespace LookupTables
''' <summary>
''' The font modes that AssocParams.mcFontTypes has a case for, in case order. A mode's position
''' here is the saved font type.
''' </summary>
Public Module IndexTables
    Private ReadOnly FontValues As Integer() = {1, 2, 3, 4, 6, 7, 8, 9, 10, 11, 12, 13}

    ' Each mode's name maps to its position, as TPTools.mcTools maps tool names.
    Public Function CreateNameIndexMap() As Dictionary(Of String, Integer)
        Dim dict As New Dictionary(Of String, Integer)()
        For i As Integer = 0 To FontValues.Length - 1
            dict.Add(MacroPgLetter.mcFontTypes(FontValues(i)).ToString(), i)
        Next
        Return dict
    End Function

    ' Each position maps to the value of its FontModeType.
    Public Function CreateShiftedIndexMap() As Dictionary(Of Integer, Integer)
        Dim dict As New Dictionary(Of Integer, Integer)()
        For i As Integer = 0 To FontValues.Length - 1
            dict.Add(i, CInt(MacroPgLetter.mcFontTypes(FontValues(i))))
        Next
        Return dict
    End Function
End Module
End Namespace
