Imports System.IO
Imports norrarix.Example
Imports norrarix.Measurements.Plugin
Imports norrarix.Measurements.SimTrans
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit builds a new instance for each test, so Errors starts empty in every one.
''' </summary>
Public Class SandingARC10Tests
    ''' <summary>
    ''' Converts gon to radians: a full circle is 400 gon, so one gon is π/200, and 100 gon gives
    ''' π/2.
    ''' </summary>
    Private Const G As Double = Math.PI / 200
    ''' <summary>
    ''' Metres per international foot. The asserts expect setup 2's heights and distances converted
    ''' from feet with it.
    ''' </summary>
    Private Const Ft As Double = 0.3048
    Private ReadOnly Errors As New List(Of String)

    Private Function Convert(path As String) As ISimFJ
        ' The plugin is loaded by name and cast to the converter contract. Its error events go
        ' into Errors so tests can assert on them.
        Dim converter = CType(Program.Load("SandingARC10_Raw"), ITotalStationPlugin)
        AddHandler converter.ErrorOccuredInFile, AddressOf Errors.Add
        Return converter.Convert(path)
    End Function

    Friend Shared Function DataPath(file As String) As String
        ' Data files are read from the test output directory, so they must be copied there.
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", file)
    End Function

    <Fact>
    Public Sub ReadsStationsAndMeasurements()
        Dim fj = Convert(DataPath("arc10.txt"))
        Assert.Equal(2, fj.KnownPoints.Count)
        Assert.Equal("ST2", fj.KnownPoints(1).Code)
        Assert.Equal("Station", fj.KnownPoints(1).Description)
        Assert.Equal(1050.0, fj.KnownPoints(1).X)
        Assert.Equal(0.0, fj.KnownPoints(1).Z)
        Assert.Equal(2, fj.Setups.Count)
        Assert.Equal("Setup:2", fj.Setups(1).Name)
        Assert.Equal("ST2", fj.Setups(1).StationCode)
        Assert.Equal(1.45 * Ft, fj.Setups(1).InstrumentHeight_InMeters, 9)
        Assert.Equal(50 * Ft, fj.Setups(1).Measurements(0).SD_InMeters, 9)
        Assert.Equal(1.5 * Ft, fj.Setups(1).Measurements(0).TH_InMeters, 9)
        ' Setup 2's horizontal angle is expected in degrees (200°), while setup 1's angles are in
        ' gon, so the angle unit differs per setup.
        Assert.Equal(200 * Math.PI / 180, fj.Setups(1).Measurements(0).HA_InRad, 9)
        Dim p1 = fj.Setups(0).Measurements(0)
        Assert.Equal("Corner", p1.Description)
        Assert.Equal(100 * G, p1.HA_InRad, 9)
        Assert.Equal(95.5 * G, p1.VA_InRad, 9)
        Assert.Equal(45.123, p1.SD_InMeters, 9)
        Assert.Equal(1.6, p1.TH_InMeters, 9)
        Assert.Equal(250.5 * G, fj.Setups(0).Measurements(1).HA_InRad, 9)
        Assert.Equal(-999.0, fj.Setups(0).Measurements(2).SD_InMeters)
        Assert.Empty(Errors)
    End Sub

    <Fact>
    Public Sub MissingFileGivesAnEmptyResult()
        ' A missing file gives empty setups and known points and raises no error event.
        Dim fj = Convert(DataPath("missing.txt"))
        Assert.Empty(fj.Setups)
        Assert.Empty(fj.KnownPoints)
        Assert.Empty(Errors)
    End Sub

    <Fact>
    Public Sub UnreadableLineIsReportedAndWhatCameBeforeIsKept()
        Dim lines = File.ReadAllLines(DataPath("arc10.txt")).ToList()
        ' Inserting at index 5 makes this the sixth line, matching "Line: 6". Its horizontal angle
        ' "x" cannot be read.
        lines.Insert(5, "SS ,P3,Bad,1.600,x,95.0000,,,40.000")
        Dim bad = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        File.WriteAllText(bad, String.Join(vbCrLf, lines) & vbCrLf)
        Dim fj = Convert(bad)
        Assert.Equal({"Error occured in Line: 6"}, Errors)
        ' Only P1 survives, and only one setup remains. Reading stops at the bad line: what came
        ' before is kept and every later line, including the second setup, is dropped.
        Assert.Equal({"P1"}, fj.Setups.Single().Measurements.Select(Function(m) m.Code))
    End Sub
End Class
