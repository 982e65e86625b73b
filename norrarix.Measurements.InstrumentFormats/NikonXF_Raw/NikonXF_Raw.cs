/*
 * Reads a comma-separated Nikon raw survey file into an ISimFJ of known points and setups,
 * converting angles to radians and lengths to meters. Convert walks the lines in order. CO lines
 * go to ReadCO, which sets the name, the serial number and the unit fields that getRad and
 * getLength read for every later line, so a unit change affects only the lines after it. OC lines
 * open a setup, LS lines set heights, OB and SS lines add measurements to the open setup, and SP
 * lines become known points through readSP. Unit and name fields live on the instance, and Convert
 * does not reset them between calls.
 */
using System;
using norrarix.Measurements.SimTrans;
namespace norrarix.Measurements.InstrumentFormats
{

    public class NikonXF_Raw: norrarix.Measurements.Plugin.ITotalStationPlugin
    {
        
        /// <summary>
        /// Chooses the formula getRad applies. It is Grads until an Angle Units comment line sets
        /// another unit.
        /// </summary>
        private enum AngleType
        {
            Grads,
            Degrees,
            Rads,
            Mils
        }
        /// <summary>
        /// Chooses the factor getLength multiplies by to reach meters.
        /// </summary>
        private enum LenghtType
        {
            Feet,
            USFeet,
            Yards,
            Meters
        }
        
        private norrarix.Measurements.Plugin.IHost objHost;
        
        /// <summary>
        /// ReadCO fills these from the Instrument and S/N comment lines, and InstrumentName joins
        /// them. Each stays null when the file has no such line.
        /// </summary>
        private string mName;
        private string msn;

        /// <summary>
        /// getRad and getLength read these at the moment each line is parsed, not after the whole
        /// file has been read.
        /// </summary>
        private AngleType mAngles;
        private LenghtType mLengths;

        public event norrarix.Measurements.Plugin.ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;

        public event norrarix.Measurements.Plugin.ITotalStationPlugin.MessageEventHandler Message;

        public NikonXF_Raw():base(){
            mAngles = AngleType.Grads;
            mLengths = LenghtType.Meters;
        }

        public string Author {
            get {
                return  "Recap";
            }
        }

        public string FormatName {
            get {
                return "Nikon XF Raw";
            }
        }

        public string TotalStationName {
            get {
                return "Nikon XF";
            }
        }
        
        public string Version {
            get {
                return "1.0";
            }
        }
        
        /// <summary>
        /// Each entry pairs a label with a wildcard pattern, separated by a pipe, which is the form
        /// a file dialog filter takes.
        /// </summary>
        public System.Collections.Generic.List<string> FileExtensions {
            get {
                System.Collections.Generic.List<string> mStrs = new System.Collections.Generic.List<string>();
                mStrs.Add("Nikon Raw Files (*.raw)|*.raw");
                mStrs.Add("All Files (*.*)|*.*");
                return mStrs;
            }
        }
        
        /// <summary>
        /// Before any Instrument or S/N line is read, the null fields concatenate as empty text,
        /// which gives just " S/N:".
        /// </summary>
        public string InstrumentName {
            get {
                return mName + " S/N:" + msn;
            }
        }
        
        public void Initialize(norrarix.Measurements.Plugin.IHost Host)
        {
            objHost = Host;
        }
        
        /// <summary>
        /// Takes the text of a CO record, splits it at colons and uses only the first two parts, so
        /// "Angle Units: DDDMMSS" sets mAngles to Degrees. Text with no colon is ignored, and an
        /// unknown unit name leaves the current setting unchanged.
        /// </summary>
        private void ReadCO(string co)
        {
            string[] strs = co.Split(':');
            if ((strs.Length) < 2)
                return;
            // The key is compared untrimmed, so a space before the colon stops the match.
            switch (strs[0]) {
                case "Instrument":
                    mName = strs[1].Trim();
                    break;
                case "Dist Units":
                    string length = strs[1].Trim();
                    switch (length) {
                        case "Metres":
                            mLengths = LenghtType.Meters;
                            break;
                        case "Feet INTL":
                            mLengths = LenghtType.Feet;
                            break;
                        case "Feet US":
                            mLengths = LenghtType.USFeet;
                            break;
                        case "Yards":
                            mLengths = LenghtType.Yards;
                            break;
                    }
                    break;
                case "Angle Units":
                    string Angle = strs[1].Trim();
                    switch (Angle) {
                        case "Gons":
                            mAngles = AngleType.Grads;
                            break;
                        case "DDDMMSS":
                            mAngles = AngleType.Degrees;
                            break;
                        case "Rads":
                        case "Radians":
                            mAngles = AngleType.Rads;
                            break;
                        case "Mils 6400":
                            mAngles = AngleType.Mils;
                            break;
                    }
                    break;
                case "S/N":
                    msn = strs[1].Trim();
                    break;
            }
        }
        
        /// <summary>
        /// Returns an empty ISimFJ when the file does not exist. Otherwise it returns whatever was
        /// parsed up to the end of the file, the first blank line or the first failing line. A
        /// setup is added to the result only when the next OC line, the end of the file or an error
        /// closes it.
        /// </summary>
        public ISimFJ Convert(string FullPathFileName)
        {
            if (!System.IO.File.Exists(FullPathFileName))
                return new SimFJ();
            System.IO.StreamReader sr = new System.IO.StreamReader(FullPathFileName);
            string content = sr.ReadToEnd();
            sr.Close();
            // Normalising every break to CRLF and then splitting at CR leaves each line after the
            // first starting with a newline character. Text that ends with a break yields a last
            // element that holds only that newline.
            string[] lines = content.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');
            int lineNumber = 0;
            int setupCount = 0;
            string backsightCode = "";
            double SHt = 0;
            double IHt = 0;
            ISimFJ fj = new SimFJ();
            ISimSetup setup = null;
            try {
                for (int i = 0; i <= lines.Length - 1; i++) {
                    lineNumber = i + 1;
                    // A blank line stops the reading rather than being skipped, and the trailing
                    // newline-only element ends the loop this way.
                    if ((lines[i].Trim() == ""))
                        break;
                    string[] fields = lines[i].Split(',');
                    // Strips the leading newline and keeps the two-letter record code. This also
                    // rewrites the array that readSP later reads, and a first field shorter than
                    // two characters throws into the catch.
                    fields[0] = fields[0].Replace("\n", "").Substring(0, 2);
                    switch (fields[0].Trim()) {
                        case "--":
                        case "JB":
                            break;
                        case "CO":
                            // Only the text up to the next comma reaches ReadCO.
                            ReadCO(fields[1].Trim());
                            break;
                        case "SP":
                            fj.KnownPoints.Add(readSP(fields));
                            break;
                        // Closes any open setup into the result and starts the next one, numbered
                        // from 1 in the order of the OC lines.
                        case "OC":
                            if ((setup != null)) {
                                fj.Setups.Add(setup);
                                setup = null;
                                setup = new SimSetup();
                                setupCount += 1;
                                if ((Message != null))
                                    Message("New Setup");
                            }
                    
                            else {
                                setup = new SimSetup();
                                setupCount += 1;
                                if ((Message != null))
                                    Message("New Setup");
                            }
                    
                            setup.Name = "Setup:" + setupCount.ToString();
                            setup.StationCode = text(fields[1]);
                            break;
                        case "BK":
                            backsightCode = text(fields[2]);
                            break;
                        // Heights go through value, so a blank field yields -999, which getLength
                        // passes through unchanged. SHt stays in force for every later OB and SS
                        // line, across setups, until the next LS line. An LS line before any OC
                        // line leaves setup null here and lands in the catch.
                        case "LS":
                            IHt = value(fields[1]);
                            SHt = value(fields[2]);
                            setup.InstrumentHeight_InMeters = getLength(IHt.ToString());
                            break;
                        // Fields 3 and 4 are angles in the current angle unit, and field 5 is a
                        // distance in the current length unit. A blank field stays -999: value("")
                        // gives -999, and its text "-999" matches the check in getRad and
                        // getLength.
                        case "OB":
                            ISimMeasurement measurement = new SimMeasurement();
                            measurement.Code = text(fields[2]);
                            measurement.HA_InRad = getRad(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(value(fields[3])));
                            measurement.VA_InRad = getRad(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(value(fields[4])));
                            measurement.SD_InMeters = getLength(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(value(fields[5])));
                            measurement.Description = text(fields[6]);
                            measurement.TH_InMeters = getLength(SHt.ToString());
                            setup.Measurements.Add(measurement);
                            measurement = null;
                            break;
                        // Handled exactly like an OB line.
                        case "SS":
                            measurement = new SimMeasurement();
                            measurement.Code = text(fields[2]);
                            measurement.HA_InRad = getRad(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(value(fields[3])));
                            measurement.VA_InRad = getRad(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(value(fields[4])));
                            measurement.SD_InMeters = getLength(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(value(fields[5])));
                            measurement.Description = text(fields[6]);
                            measurement.TH_InMeters = getLength(SHt.ToString());
                            setup.Measurements.Add(measurement);
                            measurement = null;
                            break;
                        default:
                            break;
                    }
                }
            }
    
            catch (Exception ex) {
                // Reports the 1-based number of the failing line and keeps the setup that was open
                // at that point, so the caller gets the data read before the error.
                if ((ErrorOccuredInFile != null))
                    ErrorOccuredInFile("Error occured in Line: " + lineNumber.ToString());
                if ((setup != null)) {
                    fj.Setups.Add(setup);
                    setup = null;
                }
                return fj;
            }

            // Adds the last open setup, which no later OC line closed.
            if ((setup != null)) {
                fj.Setups.Add(setup);
                setup = null;
            }


            return fj;
        }
        
        /// <summary>
        /// Parses the text in the current culture and scales it by the factor for mLengths. For
        /// example, "100" in Feet gives 30.48 meters.
        /// </summary>
        private double getLength(string str)
        {
            double dbl = 0;
            // -999 marks a blank field and is kept as it is.
            if (str == "-999")
                return -999;
            switch (mLengths) {
                case LenghtType.Meters:
                    dbl = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str);
                    break;
                case LenghtType.Feet:
                    dbl = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * 0.3048;
                    break;
                case LenghtType.Yards:
                    dbl = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * 0.9144;
                    break;
                case LenghtType.USFeet:
                    dbl = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * 0.3048006096;
                    break;
            }
            return dbl;
        }
        
        /// <summary>
        /// Converts angle text in the current unit to radians. For example, 100 gons gives π/2 and
        /// 1600 mils also gives π/2, while -999 passes through as the blank marker.
        /// </summary>
        private double getRad(string str)
        {
            double dbl = 0;
            if (str == "-999")
                return -999;
            switch (mAngles) {
                case AngleType.Grads:
                    dbl = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * Math.PI / 200;
                    break;
                // Reads the value as DDD.MMSS. For example, 123.4530 splits into 123 degrees, 45
                // minutes and 30 seconds, which gives 123.758333 degrees before the radian
                // conversion.
                case AngleType.Degrees:
                    double dou = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str);
                    double deg = Math.Floor(dou);
                    if ((deg > dou))
                        deg -= 1;
                    dou -= deg;
                    // Rounding to 8 places keeps a product that falls a hair below a whole minute
                    // from flooring to one minute short.
                    dou = Math.Round(dou * 100, 8);
                    double min = Math.Floor(dou);
                    if ((min > dou))
                        min -= 1;
                    dou -= min;
                    dou *= 100;
                    double sec = dou;
                    double deg1 = deg + min / 60 + sec / 3600;
                    dbl = deg1 * Math.PI / 180;
                    break;
                case AngleType.Mils:
                    dbl = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * Math.PI / 3200;
                    break;
                case AngleType.Rads:
                    dbl = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str);
                    break;
            }
            return dbl;
        }

        /// <summary>
        /// Builds a point from every field of an SP line, keying each field by its first two
        /// characters, trimmed: PN gives the code, E the X value, N the Y value and EL the Z value.
        /// Any other field becomes the description, so a later one replaces an earlier one. A field
        /// shorter than two characters throws into the catch in Convert.
        /// </summary>
        private SimPoint readSP(string[] S)
        {
            var p = new SimPoint();
            foreach (var J in S) {
                string K = J.Substring(0, 2).Trim();
                switch (K) {
                    // Convert has already cut fields[0] down to SP, so the record code matches
                    // here.
                    case "SP":
                        break;
                    case "PN":
                        p.Code = J.Substring(2).Trim();
                        break;
                    case "E":
                        p.X = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(J.Substring(2).Trim());
                        break;
                    case "N":
                        p.Y = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(J.Substring(2).Trim());
                        break;
                    case "EL":
                        p.Z = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(J.Substring(2).Trim());
                        break;
                    default:
                        p.Description = J.Trim();
                        break;
                }
            }
            return p;
        }

        private object code(string k)
        {
            return k.Substring(0, 2);
        }
        
        /// <summary>
        /// Drops the first two characters and trims what remains. A field shorter than two
        /// characters throws.
        /// </summary>
        private string text(string k)
        {
            return k.Substring(2).Trim();
        }
        
        /// <summary>
        /// A blank or whitespace-only field yields the -999 marker. Otherwise the first two
        /// characters are dropped and the rest is parsed in the current culture.
        /// </summary>
        private double value(string k)
        {
            if (k.Trim() == "")
                return -999;
            return Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(k.Substring(2).Trim());
        }

    }

}
