''' <summary>
''' Holds one Excel data row as an ordered cell list that starts empty.
''' </summary>
Public Class XLDataLine
    Public ReadOnly Property Cells() As New List(Of CYROVIKCell)

End Class
