''' <summary>
''' Титул для excel
''' </summary>
Public Class CYROVIKCaption

    ''' <summary>
    ''' Starts empty, but the constructor always overwrites it with the passed column, even Nothing.
    ''' </summary>
    Public Property ColumnName As String = String.Empty
    Public Property Value As String

    Public Sub New(column As String, text As String)

        Me.ColumnName = column
        Me.Value = text

    End Sub

    Public Property FontColor As System.Drawing.Color
    Public Property BackColor As System.Drawing.Color
    Public Property IsBold As Boolean
    Public Property IsItalic As Boolean
    ''' <summary>
    ''' Middle (3) unless set.
    ''' </summary>
    Public Property Alignment As ExcelAlignmentType = ExcelAlignmentType.Middle


    ''' <summary>
    ''' Returns the caption text, so string conversion shows Value.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return Me.Value

    End Function
End Class
