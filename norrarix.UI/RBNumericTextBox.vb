''' <summary>
''' A text box control that holds a Double and shows it right-aligned with a set count of decimal
''' places. NumberFormat builds the display pattern from DecimalDigits, and NumericValue reads and
''' writes the text through it. On Validating, the text is rounded and checked against the zero,
''' negative, minimum, maximum and invalid-value rules. A failed check cancels the focus change,
''' selects the text and colours it ErrorBGColor, while a pass reformats it. HasError links
''' Validating to Enter, so the error colour stays when focus returns.
''' </summary>
Public Class RBNumericTextBox

    ''' <summary>
    ''' These colours are Shared, so changing one affects every instance.
    ''' </summary>
    Public Shared EnterBGColor As Color = Color.LightYellow
    Public Shared NormalBGColor As Color = Color.White
    Public Shared ErrorBGColor = Color.Pink

    Private mdecDigits As Integer = 3
    Private _invalidValues As New List(Of Double)

    Public Sub New()
        InitializeComponent()
        Me.Text = "0.00"
        Me.TextAlign = HorizontalAlignment.Right
        ' Starting at the full Double range means no bound applies until one is set.
        __min = Double.MinValue
        __max = Double.MaxValue
    End Sub

    Public Property NumericValue() As Double
        Get
            ' Reading has a side effect: blank or non-numeric text is rewritten as a formatted
            ' zero. With 3 digits, "abc" becomes "0.000" and reads as 0.
            If Me.Text.Trim = "" Then
                Me.Text = 0.ToString(NumberFormat)
            End If

            If Not IsNumeric(Me.Text) Then
                Me.Text = Format(0.0, NumberFormat)
            End If
            ' With DecimalDigits 3, text "1.23456" returns 1.235.
            Return Math.Round(CDbl(Me.Text), DecimalDigits)
        End Get
        Set(ByVal Value As Double)
            Dim oldval As Double = NumericValue
            If IsNumeric(Value) Then
                ' The setter only formats the value, so 2.5 becomes "2.500". It does not apply the
                ' minimum, maximum or other rules; those run only in Validating.
                Me.Text = Format(Value, NumberFormat)
            End If
        End Set
    End Property

    Dim __min As Double
    Public Property MinimumValue As Double
        Get
            Return __min
        End Get
        Set(ByVal val As Double)
            ' A minimum above the maximum is ignored, which keeps min <= max. A current value
            ' below the new minimum is raised to it.
            If val > __max Then Return
            __min = val
            If NumericValue < __min Then NumericValue = __min
        End Set
    End Property

    Dim __max As Double
    Public Property MaximumValue As Double
        Get
            Return __max
        End Get
        Set(ByVal val As Double)
            ' A maximum below the minimum is ignored. A current value above the new maximum is
            ' lowered to it.
            If val < __min Then Return
            __max = val
            If NumericValue > __max Then NumericValue = __max
        End Set
    End Property

    Public Property AllowNegativeValues As Boolean = True
    Public Property AllowZero As Boolean = True

    Public ReadOnly Property InvalidValues As List(Of Double)
        Get
            Return _invalidValues
        End Get
    End Property


    Public Property DecimalDigits As Integer
        Get
            Return mdecDigits
        End Get
        Set
            If Value >= 0 Then
                mdecDigits = Value
                ' The getter rounds with the new digit count, so 1.235 set to 1 digit shows "1.2".
                Me.NumericValue = NumericValue
            End If
        End Set
    End Property

    Public ReadOnly Property NumberFormat As String
        Get
            Dim strNO As String = "0"

            ' DecimalDigits 2 gives "0.00", while 0 gives "0" with no point.
            If DecimalDigits > 0 Then
                strNO &= "."
                For i As Integer = 1 To DecimalDigits
                    strNO &= "0"
                Next i
            End If
            Return strNO
        End Get
    End Property

    Private HasError As Boolean = False
    Private Sub txtVal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        HasError = False

        ' A blank box stands for zero, which then goes through the checks below.
        If Me.Text.Trim = "" Then
            Me.Text = 0.ToString(NumberFormat)
        End If

        ' Every failed check uses the same steps: cancel, select all, set the error colour, flag
        ' HasError, and stop.
        If Not IsNumeric(Me.Text) Then
            e.Cancel = True
            Me.SelectAll()
            Me.BackColor = ErrorBGColor
            HasError = True
            Exit Sub
        End If

        ' The checks are on the value rounded to DecimalDigits, the value that is kept.
        Dim val As Double = Math.Round(CDbl(Me.Text), DecimalDigits)
        If Not AllowZero AndAlso val = 0 Then
            e.Cancel = True
            Me.SelectAll()
            Me.BackColor = ErrorBGColor
            HasError = True
            Exit Sub
        End If
        If Not AllowNegativeValues AndAlso val < 0.0 Then
            e.Cancel = True
            Me.SelectAll()
            Me.BackColor = ErrorBGColor
            HasError = True
            Exit Sub
        End If
        If val < MinimumValue Or val > MaximumValue Then
            e.Cancel = True
            Me.SelectAll()
            Me.BackColor = ErrorBGColor
            HasError = True
            Exit Sub
        End If
        For Each d As Double In InvalidValues
            ' This is an exact match on the value rounded to DecimalDigits.
            If val = d Then
                e.Cancel = True
                Me.SelectAll()
                Me.BackColor = ErrorBGColor
                HasError = True
                Exit Sub
            End If
        Next
        ' The format pattern rounds to DecimalDigits itself, so this matches the checked value.
        Me.Text = CDbl(Me.Text).ToString(NumberFormat)
        Me.BackColor = NormalBGColor

    End Sub

    Private Sub txtVal_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter acts like Tab, so focus moves on and Validating runs. SuppressKeyPress keeps
            ' the key from reaching the box.
            SendKeys.Send("{TAB}")
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub NumericTextBox_Validated(sender As Object, e As System.EventArgs) Handles Me.Validated
        ' Validated follows only an uncancelled Validating, so Text is numeric here.
        Dim ov As Double = CDbl(Me.Text)
        Me.Text = Format(ov, NumberFormat)
    End Sub

    Private Sub RBNumericTextBox_Enter(sender As Object, e As System.EventArgs) Handles Me.Enter
        ' A box whose last validation failed keeps its error colour.
        If Not HasError Then
            Me.BackColor = EnterBGColor
        End If
        Me.SelectAll()
    End Sub

    Private Sub RBNumericTextBox_Leave(sender As Object, e As System.EventArgs) Handles Me.Leave
        Me.BackColor = NormalBGColor
    End Sub

    Private Sub RBNumericTextBox_Click(sender As Object, e As System.EventArgs) Handles Me.Click
        ' Clicking reruns the Enter logic, so a click also selects all the text.
        RBNumericTextBox_Enter(sender, e)
    End Sub

End Class
