/*
 * Converts a space-separated text file of total-station records into a SimTrans field-journal
 * object of setups and their measurements. Convert reads the whole file, normalises line endings
 * and walks the lines in order. An "S" line opens a new setup, and each later "D" line adds a
 * polar measurement to it. Setups with no measurements are dropped when the next one starts and at
 * the end. The first exception stops parsing and reports the one-based line number through
 * ErrorOccuredInFile, yet the setups gathered so far are still returned.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using norrarix.Measurements.Plugin;

namespace norrarix.Measurements.InstrumentFormats
{
    public class OdrConverter : ITotalStationPlugin
    {
        /// <summary>
        /// Stored by Initialize; Convert does not read it.
        /// </summary>
        private IHost objHost;

        public string Author
        {
            get { return "Sample Software"; }
        }

        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;
        public event ITotalStationPlugin.MessageEventHandler Message;
        public string FormatName
        {
            get { return "DOS odr Converter"; }
        }
        public string TotalStationName
        {
            get { return "Any"; }
        }
        public string Version
        {
            get { return "1.0"; }
        }
        /// <summary>
        /// Each entry is a file-dialog filter, a description and a pattern joined by "|"; a new
        /// list is built on every read.
        /// </summary>
        public List<string> FileExtensions
        {
            get
            {
                var ret = new List<string>();
                ret.Add("Text Files (*.txt)|*.txt");
                ret.Add("All Files (*.*)|*.*");
                return ret;
            }
        }
        public string InstrumentName
        {
            get { return "none"; }
        }
        public SimTrans.ISimFJ Convert(string FullPathFileName)
        {
            SimTrans.ISimSetup simSetup = null;
            int lineCounter = 0;
            var fjr = default(SimTrans.ISimFJ);
            bool fileExists;

            fjr = new SimTrans.SimFJ();
            // A missing file yields an empty journal, and no event is raised.
            fileExists = File.Exists(FullPathFileName);
            if (!fileExists)
                return fjr;

            var file = new StreamReader(FullPathFileName);

            string s = file.ReadToEnd();
            // Every piece except the first starts with the "\n" left from the "\r\n" pair, so the
            // first token is stripped of "\n" below. A blank line leaves only "\n", which strips
            // to "" and is skipped.
            string[] lines = s.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');
            string[] items;
            int count = 0;
            var separators = new string[] { " " };

            try
            {
                checked
                {
                    int lastIndex = lines.Count() - 1;
                    for (int i = 0; i <= lastIndex; i++)
                    {
                        items = lines[i].Split(separators, StringSplitOptions.RemoveEmptyEntries);
                        items[0] = Strings.Replace(items[0], "\n", "", 1, -1, CompareMethod.Binary);

                        // Held outside the loop so the catch block can report the line that was
                        // being parsed.
                        lineCounter = i + 1;

                        var identifier = Strings.Trim(items[0]);
                        switch (identifier)
                        {
                            case "S":
                                // Count goes up for every "S" line, even for setups later dropped
                                // as empty, so names can skip numbers: lines S, S, D give one
                                // setup named "Setup:2".
                                if (simSetup != null)
                                {
                                    if (simSetup.Measurements.Count > 0)
                                        fjr.Setups.Add(simSetup);
                                    simSetup = null;
                                    simSetup = new SimTrans.SimSetup();
                                    count = checked(count + 1);
                                    Message?.Invoke("New Setup");
                                }
                                else
                                {
                                    simSetup = new SimTrans.SimSetup();
                                    count = checked(count + 1);
                                    Message?.Invoke("New Setup");
                                }
                                simSetup.Name = "Setup:" + count.ToString();
                                simSetup.StationCode = Strings.Trim(items[1]);
                                simSetup.InstrumentHeight_InMeters = Conversions.ToDouble(Strings.Trim(items[2]));
                                break;

                            case "D":
                                {
                                    SimTrans.ISimMeasurement simMeasurement;
                                    simMeasurement = new SimTrans.SimMeasurement();
                                    simMeasurement.Code = Strings.Trim(items[1]);
                                    simMeasurement.TH_InMeters = Conversions.ToDouble(Strings.Trim(items[2]));
                                    // Angles are read in gon, 200 per half circle, so an input of
                                    // 100 becomes 100 × π / 200 = π/2 radians.
                                    simMeasurement.HA_InRad = Conversions.ToDouble(Strings.Trim(items[3])) * Math.PI / 200.0;
                                    simMeasurement.VA_InRad = Conversions.ToDouble(Strings.Trim(items[4])) * Math.PI / 200.0;
                                    simMeasurement.SD_InMeters = Conversions.ToDouble(Strings.Trim(items[5]));
                                    // A "D" line needs an earlier "S" line, because simSetup is
                                    // null otherwise; that case, or a line with fewer than six
                                    // tokens, ends parsing through the catch block.
                                    simSetup.Measurements.Add(simMeasurement);
                                    simMeasurement = null;
                                    break;
                                }
                            case "":
                                break;
                            default:
                                {
                                    Message?.Invoke("unknown identifier in file: " + items[0]);
                                    break;
                                }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Parsing does not resume after this point, so lines after the failing one are
                // ignored.
                ErrorOccuredInFile?.Invoke("Error in line: " + lineCounter.ToString());
            }

            // Flushes the last open setup, including one cut short by an error, again dropping it
            // if it is empty.
            if (simSetup != null)
            {
                if (simSetup.Measurements.Count > 0)
                    fjr.Setups.Add(simSetup);
                simSetup = null;
            }

            file.Close();
            file.Dispose();

            return fjr;
        }

        public void Initialize(IHost Host)
        {
            objHost = Host;
        }

    }
}
