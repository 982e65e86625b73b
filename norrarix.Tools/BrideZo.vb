''' <summary>
''' Drives Microsoft Excel through late-bound COM, so it can write lists of objects to a worksheet
''' and read rows back into new objects. A caller first calls ConnectToNew or ConnectToExisting;
''' these fill the shared xlApp, xlBook and xlSheet fields, which SetHeaders, Send and Collect then
''' use without checking them. Each CYROVIKCell in DataCells ties a column letter to a property
''' name, a value type and formatting. Send reads each item's property into that column, and Collect
''' creates a T per row and sets the property from the cell. Connection and read failures are
''' reported through XLMessage; SetHeaders and Send only return False.
''' </summary>
Public Class BrideZo
    Dim xlApp As Object
    Dim xlBook As Object
    Dim xlSheet As Object


    ''' <summary>
    ''' Field initializers run before the constructor body, so the sheetName argument always
    ''' replaces the default given to _SheetName.
    ''' </summary>
    Sub New(ByVal sheetName As String)

        _SheetName = sheetName
        _DataCells = New XLDataLine
        _TitleCells = New XLTitleLine
    End Sub
    ''' <summary>
    ''' Every place in this class that raises it passes Success False, so it only reports failures.
    ''' </summary>
    Public Event XLMessage(ByVal Title As String, ByVal Details As String, ByVal Success As Boolean)
    Private _SheetName As String = "Νέο"
    Public Function ConnectToNew() As Boolean
        Try
            xlApp = Nothing
            ' Starts a new Excel process rather than attaching to a running one.
            xlApp = CreateObject("Excel.Application")

            xlBook = xlApp.Workbooks.Add()
            xlSheet = xlBook.Worksheets.Add()
        Catch ex As Exception
            RaiseEvent XLMessage("Αποτυχία σύνδεσης", "Έγινε προσπάθεια σύνδεσης με το Microsoft Excel, αλλά προέκυψε σφάλμα.", False)
            Return False
        End Try
        ' This runs outside the Try, so if Excel rejects the name, the exception reaches the
        ' caller instead of returning False.
        xlSheet.Name = Me.SheetName
        xlApp.visible = False

        xlApp.Windowstate = 1
        xlApp.visible = True
        Return True
    End Function
    Public Function ConnectToExisting() As Boolean
        Try
            xlApp = Nothing
            ' With an empty path, GetObject attaches to an Excel instance that is already running
            ' and throws if there is none, which the Catch turns into False.
            xlApp = GetObject(, "Excel.Application")
            xlBook = xlApp.ActiveWorkbook
            xlSheet = xlApp.ActiveSheet

        Catch ex As Exception
            RaiseEvent XLMessage("Αποτυχία σύνδεσης", "Έγινε προσπάθεια σύνδεσης με το Microsoft Excel, αλλά προέκυψε σφάλμα.", False)
            Return False
        End Try

        ' A running Excel with no open workbook gives no exception but leaves ActiveWorkbook as
        ' Nothing, so this case is caught separately.
        If xlBook Is Nothing Then
            RaiseEvent XLMessage("Αποτυχία σύνδεσης", "Έγινε προσπάθεια σύνδεσης με το Microsoft Excel, αλλά προέκυψε σφάλμα.", False)
            Return False
        End If
        xlApp.visible = False

        xlApp.Windowstate = 1
        xlApp.visible = True
        Return True
    End Function
    Public Property SheetName() As String
        Get
            Return _SheetName
        End Get
        Set(value As String)
            _SheetName = value
        End Set
    End Property
    Private _DataCells As XLDataLine

    Public ReadOnly Property DataCells() As XLDataLine
        Get
            Return _DataCells
        End Get
    End Property
    Private _TitleCells As XLTitleLine

    Public ReadOnly Property TitleCells() As XLTitleLine
        Get
            Return _TitleCells

        End Get
    End Property
    Public Function SetHeaders(ByVal firstRow As Integer) As Boolean
        Try
            For Each OCell As CYROVIKCaption In TitleCells.Captions
                ' Builds an A1-style address from the column letters and the row, e.g. column "B"
                ' and firstRow 1 give "B1".
                Dim Key As String = OCell.ColumnName & firstRow.ToString.Trim
                xlSheet.range(Key).Font.Bold = OCell.IsBold
                xlSheet.range(Key).Font.Italic = OCell.IsItalic
                ' VB's RGB packs the colour as R + G*256 + B*65536, the form Excel's Font.Color
                ' takes, e.g. pure red (255, 0, 0) gives 255.
                xlSheet.range(Key).Font.color = RGB(OCell.FontColor.R, OCell.FontColor.G, OCell.FontColor.B)
                xlSheet.range(Key).HorizontalAlignment = OCell.Alignment
                xlSheet.RANGE(Key).VALUE = OCell.Value
                ' AutoFit comes after the value is written so the column width fits the caption.
                xlSheet.Range(Key).EntireColumn.AutoFit
            Next
        Catch ex As Exception
            ' Captions written before the error stay on the sheet, and no XLMessage is raised.
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Values are read from Enumerator.Current, not from Obj, so L must yield the same items in
    ''' the same order on both enumerations.
    ''' </summary>
    Public Function Send(Of T As IEnumerable)(ByVal L As T, ByVal firstLine As Integer) As Boolean
        ' Excel is hidden while cells are written and shown again on both the success and the
        ' failure path.
        xlApp.Visible = False
        Dim iLine As Integer = firstLine
        Dim Enumerator As IEnumerator = L.GetEnumerator
        ' This first MoveNext puts Enumerator on the first item; it and the MoveNext at the end of
        ' each row keep Enumerator in step with the For Each.
        Enumerator.MoveNext()
        Try
            For Each Obj As Object In L
                For Each OCell As CYROVIKCell In DataCells.Cells

                    Dim Key As String = OCell.ColumnName & iLine.ToString.Trim
                    xlSheet.range(Key).Font.Bold = OCell.IsBold
                    xlSheet.range(Key).Font.Italic = OCell.IsItalic
                    xlSheet.range(Key).Font.color = RGB(OCell.FontColor.R, OCell.FontColor.G, OCell.FontColor.B)
                    xlSheet.range(Key).HorizontalAlignment = OCell.Alignment
                    ' CallByName reads the named property by late binding; if the item has no such
                    ' property, it throws and Send returns False.
                    Dim oval As Object = CallByName(Enumerator.Current, OCell.PropertyName, CallType.Get)
                    ' A ValueType other than these two writes no value, but the number format
                    ' below is still applied.
                    Select Case OCell.ValueType
                        Case ExcelDataSchemaType.OfString
                            xlSheet.RANGE(Key).VALUE = CStr(oval)
                        Case ExcelDataSchemaType.OfNumber
                            ' The number is written as a number; Excel's NumberFormat, set below,
                            ' shows it with the cell's pattern, e.g. 1234.5 with "0.00" as 1234.50.
                            xlSheet.RANGE(Key).VALUE = CDbl(oval)
                    End Select
                    xlSheet.range(Key).NumberFormat = OCell.NumberFormat
                Next
                iLine += 1
                Enumerator.MoveNext()

            Next
        Catch ex As Exception
            ' Rows already written stay on the sheet; the failure is reported only through the
            ' return value.
            xlApp.Visible = True
            Return False
        End Try
        ' After the loop, iLine is one past the last row written, e.g. firstLine 2 with three
        ' items leaves 5; AutoFit acts on the entire column, so that row number still works.
        For Each OCell As CYROVIKCell In DataCells.Cells
            Dim Key As String = OCell.ColumnName & iLine.ToString.Trim
            xlSheet.Range(Key).EntireColumn.AutoFit
        Next
        xlApp.Visible = True
        Return True
    End Function
    ''' <summary>
    ''' T As New lets each row get a fresh instance, whose properties are then set by name from the
    ''' cells.
    ''' </summary>
    Public Function Collect(Of T As New)(ByVal firstLine As Integer, ByVal breakOnBlank As Boolean, ByVal NumberOfLines As Integer) As List(Of T)
        xlApp.visible = False
        Dim iLine As Integer = firstLine
        Dim oList As New List(Of T)
        Dim oDat As T

        Dim isfirstrecord As Boolean = False
        Try
            ' NumberOfLines rows are read, e.g. firstLine 2 and NumberOfLines 3 read rows 2 to 4.
            For ii As Integer = firstLine To firstLine + NumberOfLines - 1

                oDat = New T
                ' Only the first cell in DataCells of each row is tested for blankness; blanks in
                ' later columns are converted as they stand.
                isfirstrecord = True
                For Each OCell As CYROVIKCell In DataCells.Cells
                    Dim Key As String = OCell.ColumnName & ii.ToString.Trim
                    Dim oval As Object = xlSheet.range(Key).value
                    If isfirstrecord AndAlso Trim(CStr(oval)) = "" Then
                        ' Exit Try jumps past End Try, so the blank row is not added and the list
                        ' read so far is returned. When breakOnBlank is False, the blank row is
                        ' still converted and added.
                        If breakOnBlank Then Exit Try
                    End If
                    Select Case OCell.ValueType
                        Case ExcelDataSchemaType.OfString
                            CallByName(oDat, OCell.PropertyName, CallType.Set, CStr(oval))
                        Case ExcelDataSchemaType.OfNumber
                            ' CDbl throws on text that is not a number, which ends reading through
                            ' the Catch below.
                            CallByName(oDat, OCell.PropertyName, CallType.Set, CDbl(oval))
                    End Select
                    isfirstrecord = False

                Next
                oList.Add(oDat)
                oDat = Nothing

            Next

        Catch ex As Exception
            ' The record being filled when the error occurred is not added. XLMessage reports the
            ' failure and the caller gets the rows read so far.
            xlApp.visible = True
            RaiseEvent XLMessage("Αποτυχία ανάγνωσης", "Έγινε προσπάθεια ανάγνωσης από το Microsoft Excel, αλλά προέκυψε σφάλμα.", False)
            Return oList
        End Try

        xlApp.visible = True
        Return oList
    End Function
End Class
''' <summary>
''' Describes one column mapping, used by BrideZo both to write a property into a cell and to read a
''' cell into a property. ColumnName must be the column letters only, because the row number is
''' appended to it to form the address.
''' </summary>
Public Class CYROVIKCell
    Public Sub New(ByVal column As String, ByVal objectProperty As String)
        PropertyName = objectProperty
        ColumnName = column
    End Sub
    Private _ValueType As ExcelDataSchemaType

    Public Property ValueType() As ExcelDataSchemaType
        Get
            Return _ValueType
        End Get
        Set(value As ExcelDataSchemaType)
            _ValueType = value
        End Set
    End Property
    Private _ColumnName As String = String.Empty

    Public Property ColumnName() As String
        Get
            Return _ColumnName
        End Get
        Set(value As String)
            _ColumnName = value
        End Set
    End Property
    Private _PropertyName As String

    Public Property PropertyName() As String
        Get
            Return _PropertyName
        End Get
        Set(value As String)
            _PropertyName = value
        End Set
    End Property
    Private _NumberFormat As String

    Public Property NumberFormat() As String
        Get
            Return _NumberFormat
        End Get
        Set(value As String)
            _NumberFormat = value
        End Set
    End Property
    Private _FontColor As System.Drawing.Color

    Public Property FontColor() As System.Drawing.Color
        Get
            Return _FontColor
        End Get
        Set(value As System.Drawing.Color)
            _FontColor = value
        End Set
    End Property
    Private _BackColor As System.Drawing.Color

    Public Property BackColor() As System.Drawing.Color
        Get
            Return _BackColor
        End Get
        Set(value As System.Drawing.Color)
            _BackColor = value
        End Set
    End Property
    Private _IsBold As Boolean

    Public Property IsBold() As Boolean
        Get
            Return _IsBold
        End Get
        Set(value As Boolean)
            _IsBold = value
        End Set
    End Property
    Private _IsItalic As Boolean

    Public Property IsItalic() As Boolean
        Get
            Return _IsItalic
        End Get
        Set(value As Boolean)
            _IsItalic = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Middle, so a cell whose Alignment was never set still has a defined horizontal
    ''' alignment.
    ''' </summary>
    Private _Alignment As ExcelAlignmentType = ExcelAlignmentType.Middle

    Public Property Alignment() As ExcelAlignmentType
        Get
            Return _Alignment
        End Get
        Set(value As ExcelAlignmentType)
            _Alignment = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the mapped property name, so a cell shows as the property it stands for wherever its
    ''' text form is used.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return PropertyName
    End Function
End Class
