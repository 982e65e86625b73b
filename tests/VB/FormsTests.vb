Imports System.Windows.Forms
Imports norrarix.Measurements.SimTrans
Imports norrarix.Plugins
Imports norrarix.UI
Imports Xunit

Public Class FormsTests

    ''' <summary>
    ''' Find searches the whole control tree because its second argument is True. Single throws if
    ''' the name matches no control or several, so a renamed or duplicated control fails the test at
    ''' once.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub DlgAppTransformsPointsWithTheCoefficientsEntered()
        ' The expected results fit X' = AX·X + BX·Y + CX and Y' = AY·X + BY·Y + CY. For example,
        ' X' = 2·5 + 0.5·7 + 100 = 113.5 and Y' = -0.5·5 + 2·7 + 10 = 21.5, while Z stays 3.
        Dim dlg As New dlgApp With {.Points = New List(Of ISimPoint) From {New SimPoint With {.Code = "P1", .X = 5, .Y = 7, .Z = 3}}}
        ' Show is used rather than ShowDialog, so the test thread keeps control and can read
        ' DialogResult after the click.
        dlg.Show()
        For Each box In {"numAX 2", "numBX 0.5", "numCX 100", "numAY -0.5", "numBY 2", "numCY 10"}
            Find(Of TextBox)(dlg, box.Split(" "c)(0)).Text = box.Split(" "c)(1)
        Next
        Find(Of Button)(dlg, "Button1").PerformClick()
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        Dim p = dlg.Results.Single()
        Assert.Equal({"P1", "113.5", "21.5", "3"}, {p.Code, p.X.ToString(), p.Y.ToString(), p.Z.ToString()})
    End Sub

    <Fact>
    Public Sub DlgAppAbortsWithoutPoints()
        ' Both a Nothing list and an empty list must end in Abort and leave Results as Nothing.
        For Each points In {Nothing, New List(Of ISimPoint)}
            Dim dlg As New dlgApp With {.Points = points}
            dlg.Show()
            Find(Of Button)(dlg, "Button1").PerformClick()
            Assert.Equal(DialogResult.Abort, dlg.DialogResult)
            Assert.Null(dlg.Results)
        Next
    End Sub

    <Fact>
    Public Sub DxfPropertiesAreFilledOnOk()
        Dim frm As New frmDXFProperties
        frm.Show()
        Find(Of TextBox)(frm, "txtLayerPoint").Text = "Points"
        Find(Of NumericUpDown)(frm, "numColorCode").Value = 5
        Find(Of NumericUpDown)(frm, "numRadiusPoint").Value = 2
        ' Choosing index 1 turns circles off and disables the radius box. CircleRad still reports
        ' the 2 entered before, even though DrawCircle is False.
        Find(Of ComboBox)(frm, "cmbCircle").SelectedIndex = 1
        Find(Of CheckBox)(frm, "chk3D").Checked = False
        Assert.False(Find(Of NumericUpDown)(frm, "numRadiusPoint").Enabled)
        Find(Of Button)(frm, "btnGO").PerformClick()
        ' LayerCode, ShowCode and ShowDescription are never set here, so these asserts pin the
        ' form's defaults.
        Assert.Equal({"Points", "- Point Code"}, {frm.LayerPoint, frm.LayerCode})
        Assert.Equal(5, frm.ColorCode)
        Assert.False(frm.DrawCircle)
        Assert.Equal(2.0, frm.CircleRad)
        Assert.False(frm.Draw3D)
        Assert.True(frm.ShowCode)
        Assert.False(frm.ShowDescription)
    End Sub

    <Fact>
    Public Sub DxfLayerNamesMustBeValid()
        Dim frm As New frmDXFProperties
        frm.Show()
        Dim layer = Find(Of TextBox)(frm, "txtLayerCode")
        ' The default layer text passes. Each case after it must fail: blank, a slash, an asterisk
        ' and a double quote. The name is passed as the message so the failing case is identified.
        Assert.True(frm.ValidateChildren())
        For Each name In {"  ", "a/b", "a*b", "a""b"}
            layer.Text = name
            Assert.False(frm.ValidateChildren(), name)
        Next
    End Sub

    <Fact>
    Public Sub NumericTextBoxValidatesAndFormats()
        Dim box As New RBNumericTextBox With {.DecimalDigits = 2}
        Dim form As New Form
        form.Controls.Add(box)
        form.Show()
        Dim valid = Function(text As String)
                        box.Text = text
                        Return form.ValidateChildren()
                    End Function

        ' With DecimalDigits 2, "12.345" is rounded to "12.35". A blank entry becomes "0.00" while
        ' zero is still allowed.
        Assert.True(valid("12.345"))
        Assert.Equal("12.35", box.Text)
        Assert.Equal(RBNumericTextBox.NormalBGColor, box.BackColor)
        Assert.True(valid(" "))
        Assert.Equal("0.00", box.Text)
        Assert.False(valid("abc"))
        Assert.Equal(RBNumericTextBox.ErrorBGColor, box.BackColor)

        ' These restrictions accumulate. By the last check, 50 must be nonzero, non-negative,
        ' between 10 and 100, and not 42.
        box.AllowZero = False
        Assert.False(valid("0"))
        Assert.False(valid(""))
        box.AllowNegativeValues = False
        Assert.False(valid("-20"))
        box.MaximumValue = 100
        box.MinimumValue = 10
        Assert.False(valid("5"))
        Assert.False(valid("150"))
        box.InvalidValues.Add(42)
        Assert.False(valid("42"))
        Assert.True(valid("50"))

        ' Setting NumericValue rewrites the text. Raising DecimalDigits then pads "12.35" to
        ' "12.350", and NumericValue reads back 12.35, not 12.3456.
        box.NumericValue = 12.3456
        Assert.Equal("12.35", box.Text)
        box.DecimalDigits = 3
        Assert.Equal("12.350", box.Text)
        Assert.Equal(12.35, box.NumericValue)
    End Sub
End Class
