''' <summary>
''' A dialog that gathers layer names, colours, text heights, point-circle and label-visibility
''' options for DXF output, and exposes them as public properties. On load, it selects the first
''' circle option and builds invs from invChars, which the layer validation depends on. Each layer
''' text box then refuses to lose focus while it is empty or holds a listed character. Clicking
''' btnGO copies every control value into the properties for the caller to read afterwards.
''' </summary>
Public Class frmDXFProperties
    Dim invChars As String = "<>/\"""":;?*|=‘"

    Dim invs() As Char
    Private Sub txtLayer_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLayerHeight.Validating, txtLayerPoint.Validating, txtLayerDescr.Validating, txtLayerCode.Validating
        Dim layerBox As System.Windows.Forms.TextBox = sender

        ' Whitespace-only text counts as empty, and setting e.Cancel keeps focus in the box.
        If layerBox.Text.Trim = "" Then
            e.Cancel = True
            Exit Sub
        Else
            Dim tmpchar As String = layerBox.Text.Trim
            ' Any one listed character anywhere in the name cancels, and the scan stops at the
            ' first match.
            For Each elchar As Char In invs
                If tmpchar.IndexOf(elchar) >= 0 Then
                    e.Cancel = True
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub txtLayer_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLayerPoint.Validated

    End Sub

    Private Sub frmDXFProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting index 0 also raises SelectedIndexChanged, which enables the radius box from the
        ' start.
        cmbCircle.SelectedIndex = 0
        invs = invChars.ToCharArray
    End Sub

    Private Sub cmbCircle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCircle.SelectedIndexChanged
        ' Index 1 means no circle, so the radius is not editable; index 0 sets DrawCircle in
        ' btnGO_Click.
        If cmbCircle.SelectedIndex = 1 Then
            numRadiusPoint.Enabled = False
        Else
            numRadiusPoint.Enabled = True
        End If
    End Sub


    Property LayerPoint As String
    Property LayerCode As String
    Property LayerHeight As String
    Property LayerDescr As String

    Property Draw3D As Boolean

    Property ColorPoint As Integer
    Property ColorCode As Integer
    Property ColorHeight As Integer
    Property ColorDescr As Integer

    Property HeightCode As Double
    Property HeightElevation As Double
    Property HeightDesc As Double

    Property DrawCircle As Boolean
    Property CircleRad As Double

    Property ShowCode As Boolean
    Property ShowElevation As Boolean
    Property ShowDescription As Boolean

    Private Sub btnGO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGO.Click
        ' The stored names are the untrimmed Text, even though validation checked the trimmed
        ' value.
        LayerPoint = txtLayerPoint.Text
        LayerCode = txtLayerCode.Text
        LayerHeight = txtLayerHeight.Text
        LayerDescr = txtLayerDescr.Text

        Draw3D = chk3D.Checked

        ' Value is a Decimal, and the implicit conversion to Integer rounds to even, so 2.5
        ' becomes 2.
        ColorPoint = numColorPoint.Value
        ColorCode = numColorCode.Value
        ColorHeight = numColorHeight.Value
        ColorDescr = numColorDescr.Value

        HeightCode = numHeightCode.Value
        HeightElevation = numHeightHeight.Value
        HeightDesc = numHeightDescr.Value

        DrawCircle = IIf(cmbCircle.SelectedIndex = 0, True, False)
        ' The radius is copied even when the box is disabled.
        CircleRad = numRadiusPoint.Value

        ShowCode = chkShowCode.Checked
        ShowElevation = chkShowHeight.Checked
        ShowDescription = chkShowDescr.Checked
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub
End Class
