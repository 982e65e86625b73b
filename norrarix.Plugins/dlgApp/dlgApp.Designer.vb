<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgApp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numAX = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numBX = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.numCX = New System.Windows.Forms.TextBox()
        Me.numCY = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numBY = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.numAY = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(356, 64)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Μετατροπή"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "X' = "
        '
        'numAX
        '
        Me.numAX.Location = New System.Drawing.Point(49, 12)
        Me.numAX.Name = "numAX"
        Me.numAX.Size = New System.Drawing.Size(100, 20)
        Me.numAX.TabIndex = 0
        Me.numAX.Text = "1"
        Me.numAX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(155, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(28, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "* x +"
        '
        'numBX
        '
        Me.numBX.Location = New System.Drawing.Point(191, 12)
        Me.numBX.Name = "numBX"
        Me.numBX.Size = New System.Drawing.Size(100, 20)
        Me.numBX.TabIndex = 1
        Me.numBX.Text = "0"
        Me.numBX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(297, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "* y +"
        '
        'numCX
        '
        Me.numCX.Location = New System.Drawing.Point(331, 12)
        Me.numCX.Name = "numCX"
        Me.numCX.Size = New System.Drawing.Size(100, 20)
        Me.numCX.TabIndex = 2
        Me.numCX.Text = "0"
        Me.numCX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'numCY
        '
        Me.numCY.Location = New System.Drawing.Point(331, 38)
        Me.numCY.Name = "numCY"
        Me.numCY.Size = New System.Drawing.Size(100, 20)
        Me.numCY.TabIndex = 5
        Me.numCY.Text = "0"
        Me.numCY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(297, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "* y +"
        '
        'numBY
        '
        Me.numBY.Location = New System.Drawing.Point(191, 38)
        Me.numBY.Name = "numBY"
        Me.numBY.Size = New System.Drawing.Size(100, 20)
        Me.numBY.TabIndex = 4
        Me.numBY.Text = "0"
        Me.numBY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(155, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(28, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "* x +"
        '
        'numAY
        '
        Me.numAY.Location = New System.Drawing.Point(49, 38)
        Me.numAY.Name = "numAY"
        Me.numAY.Size = New System.Drawing.Size(100, 20)
        Me.numAY.TabIndex = 3
        Me.numAY.Text = "1"
        Me.numAY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(28, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Y' = "
        '
        'dlgApp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(446, 99)
        Me.Controls.Add(Me.numCY)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.numBY)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.numAY)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.numCX)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.numBX)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.numAX)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgApp"
        Me.Opacity = 0.95R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Μετασχηματισμός συντεταγμένων"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numAX As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents numBX As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numCX As System.Windows.Forms.TextBox
    Friend WithEvents numCY As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numBY As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents numAY As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
