/*
 * Loads each total-station converter by class name, converts a sample file from the data folder
 * beside the test binaries, and checks the setups, measurements and known points it returns. Every
 * converter reports problems through ErrorOccuredInFile, which is routed into the per-test errors
 * list; ConvertSample then requires that list to stay empty. Angles are compared in radians and
 * lengths in metres, so the expected values are written as file units times a conversion constant.
 * The later theories copy a sample into a temp file with one unreadable line inserted, and check
 * the reported message and how much of the file was kept.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using norrarix.Example;
using norrarix.Measurements.Plugin;
using norrarix.Measurements.SimTrans;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace norrarix.Tests
{
    public class ConverterTests
    {
        /// <summary>
        /// Radians per gon, since a full circle of 2π radians is 400 gon; for example 100 * G is
        /// π/2.
        /// </summary>
        private const double G = Math.PI / 200;
        /// <summary>
        /// Radians per degree; 90 * D is π/2.
        /// </summary>
        private const double D = Math.PI / 180;
        /// <summary>
        /// Metres per international foot, used where a sample's units record switches lengths to
        /// feet.
        /// </summary>
        private const double Ft = 0.3048;
        /// <summary>
        /// Metres per US survey foot, slightly longer than Ft, so 45.12 * USFt and 45.12 * Ft
        /// differ in the seventh decimal and the 9-place comparisons in M tell them apart.
        /// </summary>
        private const double USFt = 0.3048006096;
        /// <summary>
        /// xUnit builds a new instance of the class for each test, so this list starts empty in
        /// every test.
        /// </summary>
        private readonly List<string> errors = new List<string>();

        public static string DataPath(string file)
        {
            // Resolves against the test output folder, so the sample files must be copied next to
            // the built assembly; ImporterTests also uses this for its drawing files.
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", file);
        }

        private ISimFJ Convert(string className, string path)
        {
            // The cast fails if the loaded class does not implement ITotalStationPlugin.
            var converter = (ITotalStationPlugin)Program.Load(className);
            // Subscribes before Convert, so every error raised during conversion is captured in
            // order.
            converter.ErrorOccuredInFile += errors.Add;
            return converter.Convert(path);
        }

        private ISimFJ ConvertSample(string className, string file)
        {
            // Checks errors only after conversion, so a converter that reports an error but still
            // returns data fails here.
            var fj = Convert(className, DataPath(file));
            Assert.Empty(errors);
            return fj;
        }

        private static void M(ISimMeasurement m, string code, double ha, double va, double sd, double th)
        {
            Assert.Equal(code, m.Code);
            // Comparisons round to 9 decimal places, which absorbs floating-point noise in unit
            // conversion but not a wrong unit.
            Assert.Equal(ha, m.HA_InRad, 9);
            Assert.Equal(va, m.VA_InRad, 9);
            Assert.Equal(sd, m.SD_InMeters, 9);
            Assert.Equal(th, m.TH_InMeters, 9);
        }

        private static void S(ISimSetup s, string station, double height, params string[] codes)
        {
            Assert.Equal(station, s.StationCode);
            Assert.Equal(height, s.InstrumentHeight_InMeters, 9);
            // Checks both the number of measurements and their order within the setup.
            Assert.Equal(codes, s.Measurements.Select(m => m.Code));
        }

        private static void P(ISimPoint p, string code, double x, double y, double z)
        {
            Assert.Equal(code, p.Code);
            // Coordinates are compared exactly, without the tolerance used for angles and lengths.
            Assert.Equal(new[] { x, y, z }, new[] { p.X, p.Y, p.Z });
        }

        [Fact]
        public void OdrConverterReadsTwoSetups()
        {
            var fj = ConvertSample("OdrConverter", "odr.txt");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "P1", "P2");
            Assert.Equal("Setup:1", fj.Setups[0].Name);
            M(fj.Setups[0].Measurements[1], "P2", 250.5 * G, 101.25 * G, 60.5, 1.7);
            S(fj.Setups[1], "ST2", 1.45, "ST1");
            M(fj.Setups[1].Measurements[0], "ST1", 0, 104.5 * G, 45.12, 1.5);
        }

        [Fact]
        public void XRTC4FConverterGroupsMeasurementsByStationAndHeight()
        {
            var fj = ConvertSample("XRTC4FConverter", "xrtc4.txm");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "P1", "P2");
            M(fj.Setups[0].Measurements[0], "P1", 100 * G, 95.5 * G, 45.123, 1.6);
            S(fj.Setups[1], "ST2", 1.45, "ST1");
            M(fj.Setups[1].Measurements[0], "ST1", 0, 104.5 * G, 45.12, 1.5);
        }

        [Fact]
        public void LandatixcReadsJoyFile()
        {
            var fj = ConvertSample("landatixc", "joy.txt");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "P1", "P2");
            M(fj.Setups[0].Measurements[1], "P2", 250.5 * G, 101.25 * G, 60.5, 1.7);
            S(fj.Setups[1], "ST2", 1.45, "ST1");
            M(fj.Setups[1].Measurements[0], "ST1", 0, 104.5 * G, 45.12, 1.5);
        }

        [Fact]
        public void SunwayTextFormatReadsStationsBacksightsAndCoordinates()
        {
            var fj = ConvertSample("SunwayATS120M_TextFormat", "sunway.txt");
            // the file is released
            using (File.Open(DataPath("sunway.txt"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)) { }
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "ST2", "P1");
            M(fj.Setups[0].Measurements[0], "ST2", 0, 100 * G, 50, 1.5);
            M(fj.Setups[0].Measurements[1], "P1", 100 * G, 95.5 * G, 45.123, 1.6);
            S(fj.Setups[1], "ST2", 1.45, "P2");
            Assert.Equal(3, fj.KnownPoints.Count);
            P(fj.KnownPoints[1], "P1", 1040, 2010, 101);
        }

        [Fact]
        public void SunwayGt7FormatReadsStationsAndObservations()
        {
            var fj = ConvertSample("SunwayATS120M_gt7_Format", "sunway.gt7");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "ST2", "P1");
            M(fj.Setups[0].Measurements[1], "P1", 100 * G, 95.5 * G, 45.123, 1.6);
            S(fj.Setups[1], "ST2", 1.45, "P2");
            Assert.Equal(2, fj.KnownPoints.Count);
            P(fj.KnownPoints[1], "ST2", 1050, 2000, 101);
        }

        [Fact]
        public void LeicaGsi8ReadsOccupiedStationsAndMeasurements()
        {
            var fj = ConvertSample("LeicaGSI_8_Format", "gsi8.GSI");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "P1", "ST2");
            M(fj.Setups[0].Measurements[0], "P1", 100 * G, 95.5 * G, 45.123, 1.6);
            S(fj.Setups[1], "ST2", 1.45, "P2");
            M(fj.Setups[1].Measurements[0], "P2", 250.5 * G, 101.25 * G, 60.5, 1.7);
        }

        [Fact]
        public void ESurveyE3AppliesItsUnitsRecords()
        {
            var fj = ConvertSample("eSurveyE3", "e3.dat");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "P1");
            // The first setup uses one unit set: π/2 for the horizontal angle, and 1440 * π / 3200
            // for the vertical angle, which is 1440 units of a circle divided into 6400.
            M(fj.Setups[0].Measurements[0], "P1", Math.PI / 2, 1440 * Math.PI / 3200, 45.123, 1.6);
            // The second setup follows a later units record, so its height and lengths are in feet
            // and its angles in degrees, while coordinates stay unscaled.
            S(fj.Setups[1], "ST2", 1.45 * Ft, "ST1");
            M(fj.Setups[1].Measurements[0], "ST1", 95.5 * D, 90 * D, 50 * Ft, 1.5 * Ft);
            Assert.Equal(3, fj.KnownPoints.Count);
            P(fj.KnownPoints[0], "ST1", 1000, 2000, 100);
            P(fj.KnownPoints[1], "P1", 1040, 2010, 101);
            P(fj.KnownPoints[2], "ST2", 1050, 2000, 101);
        }

        [Fact]
        public void LeicaGsiMask3ReadsFixedColumnsAndDerivesShortObservations()
        {
            var fj = ConvertSample("LeicaGSI_Mask3", "mask3.gsi");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "P1", "ST2");
            M(fj.Setups[0].Measurements[0], "P1", 100 * G, 95.5 * G, 45.123, 1.6);
            // a short observation is horizontal, its distance from the known points and the instrument height
            M(fj.Setups[0].Measurements[1], "ST2", 0, 100 * G, 50, 1.55);
            S(fj.Setups[1], "ST2", 1.45, "ST1");
            M(fj.Setups[1].Measurements[0], "ST1", 200 * G, 104.5 * G, 50, 1.5);
            Assert.Equal(2, fj.KnownPoints.Count);
            P(fj.KnownPoints[1], "ST2", 1050, 2000, 101);
        }

        [Fact]
        public void LeicaIdxReadsUnitsFixedPointsAndSetups()
        {
            var fj = ConvertSample("LeicaIDXConverter", "leica.idx");
            Assert.Equal(2, fj.Setups.Count);
            Assert.Equal("Setup:  2", fj.Setups[1].Name);
            S(fj.Setups[0], "ST1", 1.55, "P1", "P2");
            M(fj.Setups[0].Measurements[1], "P2", 250.5 * G, 101.25 * G, 60.5, 1.7);
            S(fj.Setups[1], "ST2", 1.45, "ST1");
            Assert.Equal(new[] { "ST1", "ST2" }, fj.KnownPoints.Select(p => p.Code));
            P(fj.KnownPoints[1], "ST2", 1050, 2000, 101);
        }

        [Fact]
        public void NikonXfRawAppliesItsUnitsRecords()
        {
            var fj = ConvertSample("NikonXF_Raw", "nikon.raw");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "P1", "P2");
            // Expected angles are degrees plus minutes; 95 + 25.0 / 60 is 95.41666… degrees, then
            // converted to radians.
            M(fj.Setups[0].Measurements[0], "P1", 90 * D, (95 + 25.0 / 60) * D, 45.123, 1.6);
            Assert.Equal("Corner", fj.Setups[0].Measurements[0].Description);
            M(fj.Setups[0].Measurements[1], "P2", (200 + 10.0 / 60) * D, 101.25 * D, 60.5, 1.6);
            // The second setup's lengths are in US survey feet, while its target heights before
            // the change (1.6) stay in metres.
            S(fj.Setups[1], "ST2", 1.45 * USFt, "ST1");
            M(fj.Setups[1].Measurements[0], "ST1", 0, (104 + 25.0 / 60) * D, 45.12 * USFt, 1.5 * USFt);
            P(fj.KnownPoints.Single(), "ST1", 1000, 2000, 100);
        }

        [Fact]
        public void NikonRawFormat2ReadsPointsSetupsAndOrientations()
        {
            var fj = ConvertSample("NikonRawFormat2", "nikon2.nik");
            Assert.Equal(2, fj.Setups.Count);
            S(fj.Setups[0], "ST1", 1.55, "P1", "ST2");
            M(fj.Setups[0].Measurements[0], "P1", 100 * G, 95.5 * G, 45.123, 1.6);
            M(fj.Setups[0].Measurements[1], "ST2", 0, 100 * G, 50, 1.5);
            S(fj.Setups[1], "ST2", 1.45, "P2");
            // The test expects the SD value -999 for this measurement, compared exactly, while its
            // horizontal angle is still read in degrees.
            Assert.Equal(-999, fj.Setups[1].Measurements[0].SD_InMeters);
            Assert.Equal(95.5 * D, fj.Setups[1].Measurements[0].HA_InRad, 9);
            Assert.Equal(2, fj.KnownPoints.Count);
            // This known point's height is expected as 0.
            P(fj.KnownPoints[1], "ST2", 1050, 2000, 0);
        }

        [Theory]
        [InlineData("XRTC4FConverter")]
        [InlineData("landatixc")]
        [InlineData("SunwayATS120M_TextFormat")]
        [InlineData("SunwayATS120M_gt7_Format")]
        [InlineData("LeicaGSI_8_Format")]
        [InlineData("OdrConverter")]
        [InlineData("eSurveyE3")]
        [InlineData("LeicaGSI_Mask3")]
        [InlineData("LeicaIDXConverter")]
        [InlineData("NikonXF_Raw")]
        [InlineData("NikonRawFormat2")]
        public void MissingFileGivesAnEmptyResult(string className)
        {
            // Uses ConvertSample, so a missing file must produce no reported error as well as an
            // empty result.
            var fj = ConvertSample(className, "missing.txt");
            Assert.Empty(fj.Setups);
            Assert.Empty(fj.KnownPoints);
        }

        private static string WithBadLine(string sample, int at, string bad)
        {
            var lines = File.ReadAllLines(DataPath(sample)).ToList();
            // Insert takes a zero-based index, so a line inserted at 3 becomes the fourth line of
            // the file, which is why the expected messages name line at + 1.
            lines.Insert(at, bad);
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + Path.GetExtension(sample));
            // Lines are joined with CRLF and the file ends with a line break; the extension is
            // kept from the sample.
            File.WriteAllText(file, string.Join("\r\n", lines) + "\r\n");
            return file;
        }

        [Theory]
        [InlineData("OdrConverter", "odr.txt", 3, "D P3 1.600 x 95 40", "Error in line: 4", 2)]
        [InlineData("landatixc", "joy.txt", 4, "P3,x,95.0,40.0,1.600", "Error in line: 5", 2)]
        [InlineData("SunwayATS120M_TextFormat", "sunway.txt", 3, "SC,P3,x,95,40,,,,1.6", "Error occured in Line: 4", 2)]
        [InlineData("SunwayATS120M_gt7_Format", "sunway.gt7", 6, "SS P3 x", "Error occured in Line: 7", 2)]
        [InlineData("LeicaGSI_Mask3", "mask3.gsi", 3, "110001+0 0000000000P3", "Error in line: 4", 1)]
        [InlineData("LeicaIDXConverter", "leica.idx", 21, "2,\"P3\",1,x,95,40,1.6,0;", "Error in line: 22", 1)]
        [InlineData("NikonXF_Raw", "nikon.raw", 9, "OB,OPST1,FPP3,ARx,ZE95.3000,SD40.000,--Bad", "Error occured in Line: 10", 1)]
        [InlineData("NikonRawFormat2", "nikon2.nik", 7, "SS,P3,1.600,40.000,x,95.5000,,Bad", "Error occured in Line: 8", 1)]
        [InlineData("LeicaGSI_8_Format", "gsi8.GSI", 2, "110009+000000P3 21.324+0000000x 22.324+0 31..00+0 51....+0 81..00+0 82..00+0 87..10+0", "Error occured in Line: 3", 1)]
        [InlineData("eSurveyE3", "e3.dat", 7, "E,P3,x,0,1.6,0,40", "Error occured in Line: 8", 1)]
        public void UnreadableLineIsReportedAndWhatCameBeforeIsKept(string className, string sample, int at, string bad, string error, int measurements)
        {
            // Uses Convert rather than ConvertSample, since exactly one error is expected here.
            var fj = Convert(className, WithBadLine(sample, at, bad));
            // The wording differs between converters ("Error in line" versus "Error occured in
            // Line"), so each case gives its own full text.
            Assert.Equal(new[] { error }, errors);
            // Single requires that reading stopped within the first setup; measurements is how
            // many of that setup's observations came before the bad line.
            Assert.Equal(measurements, fj.Setups.Single().Measurements.Count);
        }

        [Fact]
        public void XRTC4FConverterDropsTheWholeFileOnAnUnreadableLine()
        {
            // This converter is the exception to the theory above: one bad line empties the whole
            // result and the message names no line.
            var fj = Convert("XRTC4FConverter", WithBadLine("xrtc4.txm", 2, "P3,ST1,0,1.600,x,95,40,1.550"));
            Assert.Equal(new[] { "Error reading file" }, errors);
            Assert.Empty(fj.Setups);
        }
    }
}
