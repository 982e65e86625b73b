/*
 * Converts a comma-separated total-station text file into an ISimFJ of setups and measurements.
 * Convert reads the lines in order: a two-field line opens a new setup with a station code and
 * instrument height, the two-field line right after it is skipped, and each five-field line adds a
 * measurement to the current setup. Setups are kept only if they hold at least one measurement.
 * Angles are read in gon and turned into radians by getRad, and code and number fields first pass
 * through CutTrailingZeros.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using norrarix.Measurements.Plugin;
using norrarix.Measurements.SimTrans;
using Microsoft.VisualBasic.CompilerServices;

namespace norrarix.Measurements.InstrumentFormats
{
    public class landatixc : ITotalStationPlugin
    {
        private IHost objHost;
        private string mName;
        private string msn;

        public landatixc()
        {
        }

        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;
        public event ITotalStationPlugin.MessageEventHandler Message;

        public string Author
        {
            get
            {
                return "Contoso Geomatics";
            }
        }

        public string FormatName
        {
            get
            {
                return "JOY Format";
            }
        }

        public string TotalStationName
        {
            get
            {
                return "Leica";
            }
        }

        public string Version
        {
            get
            {
                return "1.0.0";
            }
        }

        public List<string> FileExtensions
        {
            get
            {
                // A new list is built on every read, and each entry is a dialog filter of the form
                // description|pattern.
                var list = new List<string>();
                list.Add("Ειδικού τύπου (*.txt)|*.txt");
                list.Add("All Files (*.*)|*.*");
                return list;
            }
        }

        public string InstrumentName
        {
            get
            {
                return mName + " S/N:" + msn;
            }
        }

        public void Initialize(IHost Host)
        {
            objHost = Host;
        }

        public ISimFJ Convert(string FullPathFileName)
        {
            ISimFJ fj = new SimFJ();
            // A missing file gives an empty result and does not raise ErrorOccuredInFile.
            if (!My.MyProject.Computer.FileSystem.FileExists(FullPathFileName)) return fj;
            string text = My.MyProject.Computer.FileSystem.ReadAllText(FullPathFileName);
            // Both CRLF and bare LF become CRLF, so splitting on CR leaves a leading LF on every
            // piece after the first, which is removed inside the loop.
            List<string> list = text.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r').ToList();
            ISimSetup simSetup = null;
            var lineNumber = 0;
            // True right after a setup line, so the next two-field line is skipped instead of
            // being read as another setup.
            var backsightLineNext = false;
            try
            {
                foreach (string value in list)
                {
                    lineNumber = checked(lineNumber + 1);
                    string line = value.Replace("\n", "");
                    string[] fields = line.Split(',');
                    if (fields.Count() == 2)
                        if (!backsightLineNext)
                        {
                            // The previous setup is added only if it has measurements, so a setup
                            // with no measurement lines is dropped.
                            if (!(simSetup is null))
                            {
                                if (simSetup.Measurements.Count > 0) fj.Setups.Add(simSetup);
                                simSetup = null;
                            }

                            string stationCode = fields[0].Trim();
                            stationCode = CutTrailingZeros(stationCode).Trim();
                            simSetup = new SimSetup
                            {
                                StationCode = stationCode
                            };
                            simSetup.InstrumentHeight_InMeters = Conversions.ToDouble(fields[1].Trim());
                            backsightLineNext = true;
                        }
                        else
                        {
                            backsightLineNext = false;
                            continue;
                        }

                    if (fields.Count() == 5)
                    {
                        var simMeasurement = new SimMeasurement();
                        simMeasurement.Code = CutTrailingZeros(fields[0].Trim());
                        simMeasurement.HA_InRad = getRad(CutTrailingZeros(fields[1]).Trim());
                        simMeasurement.VA_InRad = getRad(CutTrailingZeros(fields[2]).Trim());
                        simMeasurement.SD_InMeters = Conversions.ToDouble(CutTrailingZeros(fields[3].Trim()));
                        simMeasurement.TH_InMeters = Conversions.ToDouble(CutTrailingZeros(fields[4].Trim()));
                        // If a five-field line comes before any setup line, simSetup is null, and
                        // the resulting exception ends the loop and goes to the handler.
                        simSetup.Measurements.Add(simMeasurement);
                        simMeasurement = null;
                    }
                }
            }
            catch (Exception)
            {
                // Parsing stops at the first failing line, and lineNumber is 1-based; setups
                // finished before that line stay in the result.
                ErrorOccuredInFile?.Invoke("Error in line: " + lineNumber);
            }

            // Adds the last setup, including the one in progress when an error stopped the loop.
            if (!(simSetup is null))
            {
                if (simSetup.Measurements.Count > 0) fj.Setups.Add(simSetup);
                simSetup = null;
            }

            return fj;
        }

        private double getRad(string str)
        {
            // Converts gon to radians, so 100 gives 100 * π / 200 = π/2.
            return Conversions.ToDouble(str) * Math.PI / 200.0;
        }

        /// <summary>
        /// Removes leading '0' characters but always keeps at least one character: "007" becomes
        /// "7", "000" becomes "0", and "0.50" becomes ".50".
        /// </summary>
        public string CutTrailingZeros(string s)
        {
            while (s.Length > 1 && Operators.CompareString(s.Substring(0, 1), "0", false) == 0) s = s.Substring(1);
            return s;
        }
    }
}
