''' <summary>
''' Holds one Excel title row as an ordered caption list that starts empty.
''' </summary>
Public Class XLTitleLine

    Public ReadOnly Property Captions() As New List(Of CYROVIKCaption)

End Class
