Imports MacroPgLetter

''' <summary>
''' The dialog, shown and answered as a user would.
''' </summary>
Public Class Form2Tests
    ''' <summary>
    ''' Answer fills the form once it is on screen and then clicks a button. That button's
    ''' DialogResult closes the modal dialog, so ShowDialog returns. The closed form is not disposed
    ''' by ShowDialog and is returned for the test to read.
    ''' </summary>
    Private Shared Function Answer(fill As Action(Of Form2), button As Func(Of Form2, Button)) As Form2
        Dim form As New Form2
        AddHandler form.Shown, Sub()
                                   fill(form)
                                   button(form).PerformClick()
                               End Sub
        form.ShowDialog()
        Return form
    End Function

    ''' <summary>
    ''' Fill needs "Solid" among the font names and at least 22 tool names, because index 21 is
    ''' selected. The numbers are written with a dot, so the parse in GetFormParms2 relies on a
    ''' culture that uses a dot.
    ''' </summary>
    Private Shared Sub Fill(form As Form2, text As String)
        form.cboFont.SelectedItem = "Solid"
        form.txtHeight.Text = "5"
        form.txtSpacing.Text = "1.5"
        form.txtText.Text = text
        form.cboAlign.SelectedIndex = 2
        form.chkMacro.Checked = True
        form.cboTool.SelectedIndex = 21
        form.txtToolNumber.Text = "7"
        form.txtToolDim.Text = "0.2"
        form.txtToolRpm.Text = "8000"
        form.txtToolFeed.Text = "300"
        form.txtCutType.Text = "2"
        form.txtHighZ.Text = "2"
        form.txtLowZ.Text = "-0.1"
        form.txtStep.Text = "0.05"
    End Sub

    <Fact>
    Public Sub OK_GivesTheFieldsParsed()
        Dim form = Answer(Sub(f) Fill(f, "SN<i>"), Function(f) f.btnOK)
        Assert.Equal(DialogResult.OK, form.DialogResult)
        Dim p = form.GetFormParms2()
        Assert.True(p._success)
        Assert.Equal(DIC_FONTS("Solid"), p._fonttype)
        Assert.Equal(DIC_TOOLS.Keys(21), DIC_TOOLS.Single(Function(t) t.Value = p._tooltype).Key)
        Assert.Equal({5, 1.5, 0.2, 8000, 300, 2, -0.1, 0.05}, {p._fontheight, p._fontspacing, p._tooldim, p._toolRMP, p._toolFeed, p._zMax, p._zMin, p._cutstep})
        Assert.Equal({2, 7, 2}, {p._letteralign, p._toolnumber, p._cuttype})
        Assert.Equal("SN<i>", p._lettertext)
        Assert.True(p._letterBolMacro)
    End Sub

    <Fact>
    Public Sub EmptyTextOrBadNumber_IsNoSuccess()
        Dim form = Answer(Sub(f) Fill(f, ""), Function(f) f.btnOK)
        Assert.False(form.GetFormParms2()._success)
        ' After the empty-text failure, the text is filled in but the step is unparsable, so the
        ' result still fails because CDbl throws on "x".
        form.txtText.Text = "A"
        form.txtStep.Text = "x"
        Assert.False(form.GetFormParms2()._success)
    End Sub

    <Fact>
    Public Sub Cancel_GivesCancel()
        ' Sub(f) Return fills nothing, so Cancel is pressed on the default values.
        Assert.Equal(DialogResult.Cancel, Answer(Sub(f) Return, Function(f) f.btnCancel).DialogResult)
    End Sub
End Class
