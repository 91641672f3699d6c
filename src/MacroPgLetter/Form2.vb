Namespace MacroPgLetter
''' <summary>
''' The add-in's dialog: letter, tool and cut settings, with the saved ones shown when they read.
''' </summary>
Public Class Form2
    Inherits Form

    ''' <summary>
    ''' These controls are Friend so the tests can fill them and press the buttons directly. Each
    ''' control's row in the grid is its position in the fields array built below.
    ''' </summary>
    Friend cboFont As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend txtHeight As New TextBox
    Friend txtSpacing As New TextBox
    Friend txtText As New TextBox
    Friend cboAlign As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend chkMacro As New CheckBox With {.Text = "宏刻字 (0-9)"}
    Friend cboTool As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend txtToolNumber As New TextBox
    Friend txtToolDim As New TextBox
    Friend txtToolRpm As New TextBox
    Friend txtToolFeed As New TextBox
    Friend txtCutType As New TextBox
    Friend txtHighZ As New TextBox
    Friend txtLowZ As New TextBox
    Friend txtStep As New TextBox
    Friend btnOK As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
    Friend btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = ExeName
        AutoSize = True
        AcceptButton = btnOK
        CancelButton = btnCancel
        ' The font and tool lists show the dictionary keys. Setting SelectedIndex to 0 below needs
        ' each list to hold at least one entry, or it throws.
        cboFont.Items.AddRange(DIC_FONTS.Keys.ToArray())
        cboAlign.Items.AddRange({"左对齐", "居中", "右对齐"})
        cboTool.Items.AddRange(DIC_TOOLS.Keys.ToArray())
        cboFont.SelectedIndex = 0
        cboAlign.SelectedIndex = 0
        cboTool.SelectedIndex = 0

        ' labels and fields are paired by index, so both must keep the same length and order. The
        ' empty label is the check box's row, which shows its own text. With 15 fields, the OK and
        ' Cancel buttons land on row 15.
        Dim labels As String() = {"字体", "字高", "字距", "文字", "对齐", "", "刀具类型", "刀具编号", "刀具直径", "转速", "进给", "加工方式 (1 粗加工, 2 补正再加工, 其他 粗精加工)", "最高 Z", "最低 Z", "Z 步距"}
        Dim fields As Control() = {cboFont, txtHeight, txtSpacing, txtText, cboAlign, chkMacro, cboTool, txtToolNumber, txtToolDim, txtToolRpm, txtToolFeed, txtCutType, txtHighZ, txtLowZ, txtStep}
        Dim grid As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True}
        For i As Integer = 0 To fields.Length - 1
            fields(i).Width = 200
            grid.Controls.Add(New Label With {.Text = labels(i), .AutoSize = True}, 0, i)
            grid.Controls.Add(fields(i), 1, i)
        Next
        grid.Controls.Add(btnOK, 0, fields.Length)
        grid.Controls.Add(btnCancel, 1, fields.Length)
        Controls.Add(grid)

        ' Saved settings replace the defaults only when they read. Otherwise the first font,
        ' alignment and tool stay selected and every text box stays empty.
        Dim saved As MacroConfig.AssParams = MacroConfig.Get_Params()
        If saved._success Then
            ' The saved font and tool numbers are turned back into names by searching the values.
            ' A number with no match gives a pair whose key is Nothing, which leaves that box with
            ' no selection.
            cboFont.SelectedItem = DIC_FONTS.FirstOrDefault(Function(pair) pair.Value = saved._fonttype).Key
            txtHeight.Text = CStr(saved._fontheight)
            txtSpacing.Text = CStr(saved._fontspacing)
            txtText.Text = saved._lettertext
            ' _letteralign is used as a list index. 0 to 2 picks an entry and -1 clears it; any
            ' other value makes this assignment throw inside the constructor.
            cboAlign.SelectedIndex = saved._letteralign
            chkMacro.Checked = saved._letterBolMacro
            cboTool.SelectedItem = DIC_TOOLS.FirstOrDefault(Function(pair) pair.Value = saved._tooltype).Key
            txtToolNumber.Text = CStr(saved._toolnumber)
            txtToolDim.Text = CStr(saved._tooldim)
            txtToolRpm.Text = CStr(saved._toolRMP)
            txtToolFeed.Text = CStr(saved._toolFeed)
            txtCutType.Text = CStr(saved._cuttype)
            txtHighZ.Text = CStr(saved._zMax)
            txtLowZ.Text = CStr(saved._zMin)
            txtStep.Text = CStr(saved._cutstep)
        End If
    End Sub

    ''' <summary>
    ''' The fields, parsed as MacroConfig.Get_Params parses the settings file. _success is set only
    ''' when every field parsed and the text is not empty.
    ''' </summary>
    Public Function GetFormParms2() As MacroConfig.AssParams
        ' Fields are copied in screen order. Those assigned before a failing field keep their
        ' values in the returned settings, so callers must check _success before using any of
        ' them.
        Dim AssPrm As New MacroConfig.AssParams
        Try
            AssPrm._lettertext = txtText.Text
            ' The font and tool numbers are looked up by the shown text, the reverse of the value
            ' search in the constructor.
            AssPrm._fonttype = DIC_FONTS(cboFont.Text)
            ' CDbl and CInt parse with the current culture and throw on empty or non-numeric text,
            ' which the Catch turns into a failed result. CInt rounds a decimal such as 7.6 to 8
            ' rather than failing.
            AssPrm._fontheight = CDbl(txtHeight.Text)
            AssPrm._fontspacing = CDbl(txtSpacing.Text)
            ' The alignment is stored as the list position: 0 left, 1 centre, 2 right, in the
            ' order listed in the constructor.
            AssPrm._letteralign = cboAlign.SelectedIndex
            AssPrm._letterBolMacro = chkMacro.Checked
            AssPrm._tooltype = DIC_TOOLS(cboTool.Text)
            AssPrm._toolnumber = CInt(txtToolNumber.Text)
            AssPrm._tooldim = CDbl(txtToolDim.Text)
            AssPrm._toolRMP = CDbl(txtToolRpm.Text)
            AssPrm._toolFeed = CDbl(txtToolFeed.Text)
            AssPrm._cuttype = CInt(txtCutType.Text)
            AssPrm._zMax = CDbl(txtHighZ.Text)
            AssPrm._zMin = CDbl(txtLowZ.Text)
            AssPrm._cutstep = CDbl(txtStep.Text)
            ' The text check runs last, so a field that throws skips it. Text made only of spaces
            ' counts as non-empty here.
            AssPrm._success = AssPrm._lettertext <> ""
        Catch
            ' A field that does not parse leaves _success False; Start returns without a message.
        End Try
        Return AssPrm
    End Function
End Class
End Namespace
