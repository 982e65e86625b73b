' A dialog that applies a 2D affine transform to a caller-supplied point list. The caller sets
' Points before showing the form and reads Results after an OK result. Six text boxes hold the
' coefficients: the X and Y factors for each axis, plus an offset. Validation keeps every box
' numeric, so the click handler can convert the text directly. Each result copies Code and Z
' unchanged and gets a new X and Y.
Imports norrarix.Measurements.SimTrans

Public Class dlgApp

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Property MultDigits As String = "0.00000000"
    Private Property AddDigits As String = "0.00000000"

    ''' <summary>
    ''' The defaults form the identity transform (AX = BY = 1, everything else 0), so pressing the
    ''' button without edits returns the points unchanged.
    ''' </summary>
    Private Sub dlgApp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.numAX.Text = CDbl(1).ToString(MultDigits)
        Me.numBX.Text = CDbl(0).ToString(MultDigits)
        Me.numAY.Text = CDbl(0).ToString(MultDigits)
        Me.numBY.Text = CDbl(1).ToString(MultDigits)
        Me.numCX.Text = CDbl(0).ToString(AddDigits)
        Me.numCY.Text = CDbl(0).ToString(AddDigits)
    End Sub

    Public Property Points As List(Of ISimPoint)
    Public Property Results As List(Of ISimPoint)

    ''' <summary>
    ''' Setting e.Cancel keeps focus in the box while it is blank or non-numeric, so Validated and
    ''' the conversion below only see text that parses.
    ''' </summary>
    Private Sub num_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles numAX.Validating, numBX.Validating, numBY.Validating, numAY.Validating, numCY.Validating, numCX.Validating
        Dim tb As TextBox = CType(sender, TextBox)

        If tb.Text.Trim = "" Then e.Cancel = True
        If Not IsNumeric(tb.Text) Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Rewrites accepted input with eight decimals, so "2" shows as "2.00000000".
    ''' </summary>
    Private Sub numMult_Validated(sender As Object, e As EventArgs) Handles numAX.Validated, numBX.Validated, numBY.Validated, numAY.Validated
        Dim tb As TextBox = CType(sender, TextBox)
        Dim val As Double = CDbl(tb.Text.Trim)
        tb.Text = val.ToString(MultDigits)
    End Sub

    Private Sub numAdd_Validated(sender As Object, e As EventArgs) Handles numCX.Validated, numCY.Validated
        Dim tb As TextBox = CType(sender, TextBox)
        Dim val As Double = CDbl(tb.Text.Trim)
        tb.Text = val.ToString(AddDigits)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' With no points, or an empty list, the dialog closes with Abort and Results is left
        ' untouched.
        If Me.Points Is Nothing Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        Else

            If Me.Points.Count = 0 Then
                Me.DialogResult = Windows.Forms.DialogResult.Abort
                Me.Close()
            Else
                Dim dAX As Double = CDbl(numAX.Text.Trim)
                Dim dBX As Double = CDbl(numBX.Text.Trim)
                Dim dCX As Double = CDbl(numCX.Text.Trim)
                Dim dAY As Double = CDbl(numAY.Text.Trim)
                Dim dBY As Double = CDbl(numBY.Text.Trim)
                Dim dCY As Double = CDbl(numCY.Text.Trim)

                Results = New List(Of ISimPoint)

                For Each pnt As ISimPoint In Me.Points
                    Dim point As New SimPoint

                    point.Code = pnt.Code
                    point.Z = pnt.Z
                    ' For example, with AX=1, BX=0.5, CX=10 and the point (2, 3), the new X is 1*2
                    ' + 0.5*3 + 10 = 13.5.
                    point.X = dAX * pnt.X + dBX * pnt.Y + dCX
                    point.Y = dAY * pnt.X + dBY * pnt.Y + dCY

                    Me.Results.Add(point)
                Next

                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

End Class
