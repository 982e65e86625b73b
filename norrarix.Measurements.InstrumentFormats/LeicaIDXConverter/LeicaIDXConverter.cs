/*
 * Reads a Leica IDX text file into an ISimFJ holding known points and instrument setups with their
 * slope measurements, all converted to meters and radians. Convert reads the whole file, turns
 * tabs into spaces and normalises line breaks, then walks the lines with one shared index,
 * entering UNITS, DATABASE and THEODOLITE blocks at their header lines. UNITS lines go through
 * getCO, which sets the unit fields that getLength and getRad later read, so a UNITS block only
 * affects data that comes after it. Each setup stays open until the next SETUP line or the end of
 * the file, and is added then. Any exception ends the walk and raises ErrorOccuredInFile with the
 * line number, and whatever was parsed so far is still returned.
 */
using norrarix.Measurements.Plugin;
using norrarix.Measurements.SimTrans;
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace norrarix.Measurements.InstrumentFormats
{
    public class LeicaIDXConverter : ITotalStationPlugin
    {

        private IHost objHost;
        string mName;
        string msn;

        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;
        public event ITotalStationPlugin.MessageEventHandler Message;

        public string Author
        {
            get
            {
                return "Northwind Geomatics";
            }
        }

        public string FormatName
        {
            get
            {
                return "IDX";
            }
        }

        /// <summary>
        /// Each entry uses the file-dialog filter form "label|pattern", so the IDX filter comes
        /// first and is the default.
        /// </summary>
        public List<string> FileExtensions
        {
            get
            {
                List<string> l = new List<string>();
                l.Add("IDX Files (*.idx)|*.idx");
                l.Add("All Files (*.*)|*.*");
                return l;
            }
        }

        public string InstrumentName
        {
            get
            {
                return mName;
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
                return "2.0";
            }
        }

        public void Initialize(IHost Host)
        {
            objHost = Host;
        }

        /// <summary>
        /// With no ANGULAR line, angles count as grads, because Grads is the enum's zero value.
        /// Neither unit field is reset in Convert, so units read from one file carry over to the
        /// next file converted by the same instance.
        /// </summary>
        AngleType mAngles;
        LenghtType mLengths = LenghtType.Meters;
        private enum AngleType
        {
            Grads,
            Degrees,
            Rads,
            Mils
        }

        private enum LenghtType
        {
            Feet,
            USFeet,
            Yards,
            Meters
        }
        /// <summary>
        /// Takes one UNITS line, splits it on spaces and switches on the first token (ANGULAR or
        /// LINEAR) and the second (the unit). Unknown keywords or units leave the current setting
        /// unchanged. The "END UNITS" line also passes through here and matches no case. A blank
        /// line leaves parts empty, so parts[0] throws and Convert's catch ends the parse.
        /// </summary>
        private void getCO(string co)
        {
            string[] parts = co.Trim().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);

            switch (parts[0])
            {
                case "ANGULAR":
                    switch (parts[1].Trim())
                    {
                        case "GRADS":
                        case "GONS":
                        case "GRADIANS":
                            mAngles = AngleType.Grads; break;
                        case "DEGS":
                        case "DEG":
                        case "DEGREE":
                        case "DEGREES":
                            mAngles = AngleType.Degrees; break;
                        case "MILS":
                            mAngles = AngleType.Mils; break;
                        case "RADS":
                        case "RAD":
                        case "RADIANS":
                            mAngles = AngleType.Rads; break;
                    }
                    break;
                case "LINEAR":
                    switch (parts[1].Trim())
                    {
                        case "METER":
                        case "METRE":
                        case "METERS":
                        case "METRES":
                            mLengths = LenghtType.Meters; break;
                        case "FEET":
                        case "FT":
                            mLengths = LenghtType.Feet; break;
                        case "USFEET":
                        case "USAFEET":
                            mLengths = LenghtType.USFeet; break;
                        case "YARD":
                        case "YARDS":
                            mLengths = LenghtType.Yards; break;
                    }
                    break;
            }
        }
        public ISimFJ Convert(string FullPathFileName)
        {
            ISimFJ sf = new SimFJ();

            // A missing file gives an empty result and raises no error event.
            if (!System.IO.File.Exists(FullPathFileName)) return sf;


            var sr = new System.IO.StreamReader(FullPathFileName);
            string file = sr.ReadToEnd();
            sr.Close();
            file = file.Replace("\t", " ");
            // After this, every line but the first begins with '\n', which is why the header and
            // end-marker tests below all compare trimmed text.
            string[] data = file.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');
            ISimMeasurement m;
            ISimSetup setup = null;
            ISimPoint point;
            int count = 0;
            int i = 0;
            file = string.Empty;
            file = null;
            char[] splitter = { ' ' };
            string[] split = null;

            try
            {
                for (i = 0; i <= Enumerable.Count(data) - 1; i++)
                {
                    if (data[i].Trim().StartsWith("SYSTEM", StringComparison.Ordinal))
                        mName = data[i].Trim().Substring(7).Trim();
                    if (data[i].Trim() == "UNITS")
                    {
                        // The index moves forward before each read, so the UNITS header itself is
                        // never passed to getCO.
                        for (; data[i].Trim() != "END UNITS"; )
                        {
                            i++;
                            getCO(data[i]);
                        }
                    }
                    if (data[i].Trim() == "DATABASE")
                    {
                        while (data[i].ToUpper().Trim() != "END DATABASE".ToUpper())
                        {
                            i++;
                            if (data[i].ToUpper().Trim() == "END DATABASE".ToUpper()) break;
                            split = data[i].Split(',');
                            // Rows whose first comma field is not numeric, such as column
                            // headings, are skipped.
                            if (!Information.IsNumeric(split[0])) continue;
                            point = new SimPoint();
                            // A row with any blank coordinate field is dropped before its point is
                            // filled in.
                            if (split[2].Trim() == "" || split[3].Trim() == "" || split[4].Trim() == "") continue;


                            point.Code = Microsoft.VisualBasic.Strings.Trim(split[1]).Replace("\"", "");
                            point.X = getLength(Microsoft.VisualBasic.Strings.Trim(split[2]));
                            point.Y = getLength(Microsoft.VisualBasic.Strings.Trim(split[3]));
                            point.Z = getLength(Microsoft.VisualBasic.Strings.Trim(split[4]));
                            point.Description = Microsoft.VisualBasic.Strings.Trim(split[7]);

                            // Only points whose description contains "FIX" are kept, as known
                            // points; all other points are discarded.
                            if (point.Description.Contains("FIX"))
                                sf.KnownPoints.Add(point);
                            point = null;
                        }
                    }
                    if (data[i].Trim() == "THEODOLITE")
                    {
                        while (data[i].Trim() != "END THEODOLITE")
                        {
                            i++;
                            if (data[i].Trim() == "END THEODOLITE") break;
                            // Reaching a new SETUP stores the previous setup first, so setups are
                            // added in file order.
                            if (data[i].Trim() == "SETUP")
                            {

                                if (setup != null)
                                {
                                    sf.Setups.Add(setup);
                                    setup = null;
                                }

                                setup = new SimSetup();
                                count++;
                                // The line after SETUP is skipped. In the line after that, the
                                // second space-separated token, with quotes removed, is the
                                // station code. The next line's second token, with ';' removed, is
                                // the instrument height.
                                i++;
                                i++;
                                split = data[i].Trim().Split(splitter, StringSplitOptions.RemoveEmptyEntries);
                                // count starts at 0 and is raised first, so the first setup is
                                // named "Setup:  1".
                                setup.Name = "Setup:  " + count.ToString();
                                setup.StationCode = Microsoft.VisualBasic.Strings.Trim(split[1]).Replace("\"", "");
                                i++;
                                split = data[i].Trim().Split(splitter, StringSplitOptions.RemoveEmptyEntries);
                                setup.InstrumentHeight_InMeters = getLength(split[1].Trim().Replace(";", ""));
                                Message?.Invoke("New Setup");

                            }

                            if (data[i].Trim().StartsWith("SLOPE", StringComparison.Ordinal))
                            {
                                // A new list is made for each SLOPE block, so a second SLOPE block
                                // under the same setup replaces the first one's measurements.
                                setup.Measurements = new List<ISimMeasurement>();
                                while (data[i].Trim() != "END SLOPE")
                                {
                                    i++;
                                    if (data[i].Trim() == "END SLOPE") break;
                                    split = data[i].Trim().Split(',');
                                    if (!Information.IsNumeric(split[0])) continue;
                                    m = new SimMeasurement();
                                    m.Code = split[1].Trim().Replace("\"", "");

                                    // Comma fields 3 to 6 are horizontal angle, vertical angle,
                                    // slope distance and target height, each converted to the
                                    // current units.
                                    m.HA_InRad = getRad(split[3].Trim());
                                    m.VA_InRad = getRad(split[4].Trim());
                                    m.SD_InMeters = getLength(split[5].Trim());
                                    m.TH_InMeters = getLength(split[6].Trim());
                                    setup.Measurements.Add(m);
                                    m = null;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // i is zero-based, so the event reports the failing line counted from 1.
                ErrorOccuredInFile?.Invoke("Error in line: " + (i + 1).ToString());
            }
            // The last open setup has no following SETUP line to store it, so it is added here.
            // This also happens after an error.
            if (setup != null)
            {
                sf.Setups.Add(setup);
                setup = null;
            }

            return sf;
        }
        /// <summary>
        /// Converts a numeric string to meters using the factor for the current length unit. For
        /// example, 10 feet gives 10 × 0.3048 = 3.048 m, and 100 US survey feet give 30.48006096 m.
        /// </summary>
        private double getLength(string str)
        {
            double GetLength = default;
            switch (mLengths)
            {
                case LenghtType.Meters:
                    GetLength = Conversions.ToDouble(str);
                    break;
                case LenghtType.Feet:
                    GetLength = Conversions.ToDouble(str) * 0.3048d;
                    break;
                case LenghtType.Yards:
                    GetLength = Conversions.ToDouble(str) * 0.9144d;
                    break;
                case LenghtType.USFeet:
                    GetLength = Conversions.ToDouble(str) * 0.3048006096d;
                    break;
            }
            return GetLength;
        }
        /// <summary>
        /// Converts a numeric string to radians for the current angle unit: grads divide by 200,
        /// degrees by 180 and mils by 3200, each then multiplied by π. For example, 100 grads and
        /// 90 degrees both give π/2, and 3200 mils give π, half of a 6400-mil circle.
        /// </summary>
        private double getRad(string str)
        {
            double GetRad = default;
            switch (mAngles)
            {
                case AngleType.Grads:
                    GetRad = Conversions.ToDouble(str) * Math.PI / 200.0d;
                    break;
                case AngleType.Degrees:
                    GetRad = Conversions.ToDouble(str) * Math.PI / 180.0d;
                    break;
                case AngleType.Mils:
                    GetRad = Conversions.ToDouble(str) * Math.PI / 3200.0d;
                    break;
                case AngleType.Rads:
                    GetRad = Conversions.ToDouble(str);
                    break;
            }
            return GetRad;
        }
    }
}
