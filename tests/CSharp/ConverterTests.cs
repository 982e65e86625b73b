using System;
using System.Collections.Generic;
using System.IO;
using norrarix.Example;
using norrarix.Measurements.Plugin;
using norrarix.Measurements.SimTrans;
using Xunit;

namespace norrarix.Tests
{
    public class ConverterTests
    {
        private const double G = Math.PI / 200;
        private readonly List<string> errors = new List<string>();

        private ISimFJ Convert(string className, string file)
        {
            var converter = (ITotalStationPlugin)Program.Load(className);
            converter.ErrorOccuredInFile += errors.Add;
            return converter.Convert(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", file));
        }

        private static void Measured(ISimMeasurement m, string code, double ha, double va, double sd, double th)
        {
            Assert.Equal(code, m.Code);
            Assert.Equal(ha, m.HA_InRad, 9);
            Assert.Equal(va, m.VA_InRad, 9);
            Assert.Equal(sd, m.SD_InMeters, 9);
            Assert.Equal(th, m.TH_InMeters, 9);
        }

        private static void Setup(ISimSetup s, string station, double height, int measurements)
        {
            Assert.Equal(station, s.StationCode);
            Assert.Equal(height, s.InstrumentHeight_InMeters, 9);
            Assert.Equal(measurements, s.Measurements.Count);
        }

        [Fact]
        public void OdrConverterReadsTwoSetups()
        {
            var fj = Convert("OdrConverter", "odr.txt");
            Assert.Equal(2, fj.Setups.Count);
            Setup(fj.Setups[0], "ST1", 1.55, 2);
            Assert.Equal("Setup:1", fj.Setups[0].Name);
            Measured(fj.Setups[0].Measurements[1], "P2", 250.5 * G, 101.25 * G, 60.5, 1.7);
            Setup(fj.Setups[1], "ST2", 1.45, 1);
            Measured(fj.Setups[1].Measurements[0], "ST1", 0, 104.5 * G, 45.12, 1.5);
            Assert.Empty(errors);
        }
    }
}
