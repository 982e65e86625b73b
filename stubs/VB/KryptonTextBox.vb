' Stand-in for the Krypton toolkit's KryptonTextBox, which no package registry here serves:
' a plain Windows Forms TextBox, so that controls built on it edit text for real.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonTextBox
        Inherits System.Windows.Forms.TextBox
    End Class

End Namespace
