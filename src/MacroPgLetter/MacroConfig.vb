' Moves lettering job settings between the AssParams structure and a configuration INI file,
' grouped under Letter, Tool and Cut sections. Get_Params reads each key from
' IniFileApi.ConfigFilePath, converts it to the field's type and flags success on the returned
' copy. Set_CfgParams writes the fields back as strings under the same section and key names. The
' two functions share only those names and the file path, so a key renamed in one must be renamed
' in the other.
Imports Mastercam.App
Imports Mastercam.IO
Imports Mastercam.Math
Imports Mastercam.GeometryUtility
Imports Mastercam.Database
Imports Mastercam.Database.Types
Imports IniFileInterop

Namespace MacroPgLetter
Public Module MacroConfig
    ''' <summary>
    ''' A value type, so each function works on its own copy. _success starts False in a new
    ''' instance and is set True by Get_Params only after every key has converted.
    ''' </summary>
    Public Structure AssParams 'structure for conteining parameters associated to the assisstant
        Public _fonttype As Integer
        Public _fontheight As Double 'font height
        Public _fontspacing As Double 'space between the characters
        Public _lettertext As String 'The letter
        Public _letteralign As Integer 'position of the letter 0=left 1=center 2=right
        Public _letterBolMacro As Boolean 'boolena value to paint or not the alignement rectangle
        Public _tooltype As Integer 'type of tool
        Public _tooldim As Double 'tool diameter
        Public _toolnumber As Integer 'tool number
        Public _toolRMP As Double ' tool Rmp
        Public _toolFeed As Double 'tool feed
        Public _cuttype As Integer 'type of cut
        Public _zMax As Double 'i value for the first pass
        Public _zMin As Double
        Public _cutstep As Double 'step of Z for every pass
        Public _success As Boolean
    End Structure

    ''' <summary>
    ''' Get configuration parameters (output params) for the associated entity
    ''' </summary>
    Public Function Get_Params() As AssParams
		Dim AssPrm As New AssParams

		' Keys are read in declaration order. If one fails, the fields before it keep their read
		' values, the rest stay at their defaults and _success stays False. The partly filled
		' structure is still returned after the error dialog.
		Try

			' A missing key yields the empty default, and CInt and CDbl reject an empty string
			' with an exception, so every numeric key must be present for a successful read.
			' Numbers are parsed with the current culture, which matches how Set_CfgParams formats
			' them with CStr.
			AssPrm._fonttype = CInt(IniFileApi.ReadIniValue("Letter", "FontType", "", IniFileApi.ConfigFilePath))
			AssPrm._fontheight = CDbl(IniFileApi.ReadIniValue("Letter", "FontHeight", "", IniFileApi.ConfigFilePath))
			AssPrm._fontspacing = CDbl(IniFileApi.ReadIniValue("Letter", "FontSpacing", "", IniFileApi.ConfigFilePath))
			AssPrm._lettertext = IniFileApi.ReadIniValue("Letter", "LetterText", "", IniFileApi.ConfigFilePath)
			AssPrm._letteralign = CInt(IniFileApi.ReadIniValue("Letter", "LetterAlign", "", IniFileApi.ConfigFilePath))
			' This flag is the only value that goes through IsTruthy instead of a direct
			' conversion.
			AssPrm._letterBolMacro = IniFileApi.IsTruthy(IniFileApi.ReadIniValue("Letter", "IsMacro", "", IniFileApi.ConfigFilePath))
			AssPrm._tooltype = CInt(IniFileApi.ReadIniValue("Tool", "ToolType", "", IniFileApi.ConfigFilePath))
			AssPrm._toolnumber = CInt(IniFileApi.ReadIniValue("Tool", "ToolNumber", "", IniFileApi.ConfigFilePath))
			AssPrm._tooldim = CDbl(IniFileApi.ReadIniValue("Tool", "ToolDim", "", IniFileApi.ConfigFilePath))
			AssPrm._toolRMP = CDbl(IniFileApi.ReadIniValue("Tool", "ToolRmp", "", IniFileApi.ConfigFilePath))
			AssPrm._toolFeed = CDbl(IniFileApi.ReadIniValue("Tool", "ToolFeed", "", IniFileApi.ConfigFilePath))
			AssPrm._cuttype = CInt(IniFileApi.ReadIniValue("Cut", "CutType", "", IniFileApi.ConfigFilePath))
			AssPrm._zMax = CDbl(IniFileApi.ReadIniValue("Cut", "HighZ", "", IniFileApi.ConfigFilePath))
			AssPrm._zMin = CDbl(IniFileApi.ReadIniValue("Cut", "LowZ", "", IniFileApi.ConfigFilePath))
			AssPrm._cutstep = CDbl(IniFileApi.ReadIniValue("Cut", "StepZ", "", IniFileApi.ConfigFilePath))

			AssPrm._success = True

		Catch ex As Exception
			' The message is shown to the user instead of being rethrown, so the caller learns of
			' the failure only through _success.
			DialogManager.Error(ex.Message, "")
		End Try

		Return AssPrm

	End Function

	''' <summary>
	''' Set configuration parameters (input params) for the associated entity
	''' </summary>
	Public Function Set_CfgParams(FormAss as AssParams) As Boolean

		Try
			' Keys are written one at a time. A failure midway leaves the earlier keys updated and
			' the later keys holding their old values, and the function returns False.
			IniFileApi.WriteIniValue("Letter", "FontType", CStr(FormAss._fonttype), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Letter", "FontHeight", CStr(FormAss._fontheight), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Letter", "FontSpacing", CStr(FormAss._fontspacing), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Letter", "LetterText", FormAss._lettertext, IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Letter", "LetterAlign", CStr(FormAss._letteralign), IniFileApi.ConfigFilePath)
			' IsMacro is always written as 0, whatever _letterBolMacro holds, so a later
			' Get_Params returns whatever IsTruthy makes of 0.
			IniFileApi.WriteIniValue("Letter", "IsMacro", "0", IniFileApi.ConfigFilePath)

			IniFileApi.WriteIniValue("Tool", "ToolType", CStr(FormAss._tooltype), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Tool", "ToolNumber", CStr(FormAss._toolnumber), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Tool", "ToolDim", CStr(FormAss._tooldim), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Tool", "ToolRmp", CStr(FormAss._toolRMP), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Tool", "ToolFeed", CStr(FormAss._toolFeed), IniFileApi.ConfigFilePath)

			IniFileApi.WriteIniValue("Cut", "CutType", CStr(FormAss._cuttype), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Cut", "HighZ", CStr(FormAss._zMax), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Cut", "LowZ", CStr(FormAss._zMin), IniFileApi.ConfigFilePath)
			IniFileApi.WriteIniValue("Cut", "StepZ", CStr(FormAss._cutstep), IniFileApi.ConfigFilePath)
			Return True
		Catch
			' The bare Catch turns any exception into a False result without showing anything to
			' the user, unlike Get_Params.
			Return False
		End Try

	End Function

End Module
End Namespace
