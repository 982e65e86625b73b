Imports norrarix.Measurements.SimTrans
Imports norrarix.Tools
Imports Xunit

Public Class BrideZoTests
    Private ReadOnly Messages As New List(Of String)

    Private Function NewBridge(ParamArray cells As String()) As BrideZo
        Dim bridge As New BrideZo("Points")
        AddHandler bridge.XLMessage, Sub(title, details, success) Messages.Add(title & "|" & success)
        For Each cell In cells
            Dim parts = cell.Split(" "c)
            bridge.DataCells.Cells.Add(New CYROVIKCell(parts(0), parts(1)) With {
                .ValueType = If(parts(2) = "s", ExcelDataSchemaType.OfString, ExcelDataSchemaType.OfNumber), .NumberFormat = "0.000"})
        Next
        Return bridge
    End Function

    <Fact>
    Public Sub SendsAndCollectsRecordsThroughTheRunningExcel()
        ' Where no Excel runs, attaching fails.
        Dim attached = NewBridge("A Code s")
        Assert.False(attached.ConnectToExisting())
        Assert.Equal({"Αποτυχία σύνδεσης|False"}, Messages)

        Dim points As New List(Of ISimPoint) From {
            New SimPoint With {.Code = "P1", .X = 1000.5, .Y = 2000.25},
            New SimPoint With {.Code = "P2", .X = 1010, .Y = 2010.125}}
        Dim bridge = NewBridge("A Code s", "B X n", "C Y n")
        bridge.TitleCells.Captions.Add(New CYROVIKCaption("A", "Code"))
        bridge.TitleCells.Captions.Add(New CYROVIKCaption("B", "Easting"))
        Assert.True(bridge.ConnectToNew())
        Assert.True(bridge.SetHeaders(1))
        Assert.True(bridge.Send(points, 2))

        Dim back = bridge.Collect(Of SimPoint)(2, True, 5)
        Assert.Equal({"P1", "P2"}, back.Select(Function(p) p.Code))
        Assert.Equal({1000.5, 1010.0}, back.Select(Function(p) p.X))
        Assert.Equal(2010.125, back(1).Y)
        ' Without breakOnBlank the blank rows up to NumberOfLines come back as records.
        Assert.Equal(3, bridge.Collect(Of SimPoint)(2, False, 3).Count)

        ' A second bridge attaches to the same Excel and reads the title row, then a number as it was sent.
        attached = NewBridge("A Code s", "B Description s")
        Assert.True(attached.ConnectToExisting())
        Dim rows = attached.Collect(Of SimPoint)(1, True, 2)
        Assert.Equal({"Code", "Easting", "P1", "1000.5"}, {rows(0).Code, rows(0).Description, rows(1).Code, rows(1).Description})
        Assert.Single(Messages)

        ' Text in a numeric column stops the reading and is reported.
        Assert.Empty(bridge.Collect(Of SimPoint)(1, True, 2))
        Assert.Equal("Αποτυχία ανάγνωσης|False", Messages.Last())
    End Sub
End Class
