Imports ComponentFactory.Krypton.Toolkit

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RBNumericTextBox
    Inherits KryptonTextBox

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        ' 
        ' RBNumericTextBox
        ' 
        Me.Size = New System.Drawing.Size(804, 20)
        Me.Text = "0"
        Me.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ResumeLayout(False)

    End Sub

End Class
