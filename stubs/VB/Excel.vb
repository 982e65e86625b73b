' Stand-in for Microsoft Excel, which is not on this machine: an application that keeps its
' workbooks, sheets and cells in memory, with the members that BrideZo calls. CreateObject
' finds it by its ProgId, and RunningObjects.GetObject attaches to it while it runs.
Imports System.Runtime.InteropServices

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public Property WindowState As Integer
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub New()
            norrarix.Tools.RunningObjects.Register("Excel.Application", Me)
        End Sub

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                If ActiveWorkbook Is Nothing Then Return Nothing
                Return ActiveWorkbook.Worksheets.Active
            End Get
        End Property
    End Class

    Public Class Workbooks
        Friend Property Active As Workbook

        Public Function Add() As Workbook
            Active = New Workbook
            Return Active
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Worksheets

        Public Sub New()
            Worksheets.Add()
        End Sub
    End Class

    Public Class Worksheets
        Private ReadOnly mSheets As New List(Of Worksheet)
        Friend Property Active As Worksheet

        Public Function Add() As Worksheet
            Active = New Worksheet With {.Name = "Sheet" & (mSheets.Count + 1)}
            mSheets.Add(Active)
            Return Active
        End Function
    End Class

    Public Class Worksheet
        Public Property Name As String
        Friend ReadOnly Cells As New Dictionary(Of String, Range)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly Columns As New Dictionary(Of String, Column)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' One cell, by its address such as "B7".
        ''' </summary>
        Public Function Range(address As String) As Range
            ' Every address string becomes one cell keyed by its exact text. In Excel, "A1:B2"
            ' spans several cells and "$B$7" is the same cell as "B7"; here each gives a separate
            ' single cell.
            Dim cell As Range = Nothing
            If Not Cells.TryGetValue(address, cell) Then
                cell = New Range(Me, address)
                Cells(address) = cell
            End If
            Return cell
        End Function
    End Class

    Public Class Range
        Public Property Value As Object
        Public Property NumberFormat As String
        Public Property HorizontalAlignment As Integer
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property EntireColumn As Column

        Friend Sub New(sheet As Worksheet, address As String)
            Dim letters = address.TrimEnd("0123456789".ToCharArray())
            If Not sheet.Columns.TryGetValue(letters, EntireColumn) Then
                EntireColumn = New Column(sheet, letters)
                sheet.Columns(letters) = EntireColumn
            End If
        End Sub
    End Class

    Public Class Font
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Color As Integer
    End Class

    Public Class Column
        Private ReadOnly mSheet As Worksheet
        Private ReadOnly mLetters As String
        Public Property ColumnWidth As Integer

        Friend Sub New(sheet As Worksheet, letters As String)
            mSheet = sheet
            mLetters = letters
        End Sub

        ''' <summary>
        ''' Widens the column to its longest text.
        ''' </summary>
        Public Sub AutoFit()
            ' The width becomes the character count of the longest value in the column and never
            ' shrinks. Excel instead measures the rendered text in its font and can narrow the
            ' column.
            For Each cell In mSheet.Cells
                If cell.Key.TrimEnd("0123456789".ToCharArray()).Equals(mLetters, StringComparison.OrdinalIgnoreCase) Then
                    ColumnWidth = Math.Max(ColumnWidth, CStr(cell.Value.Value & "").Length)
                End If
            Next
        End Sub
    End Class

End Namespace
