/*
 * Reads a comma-separated text file of total station records and builds a SimFJ of setups, their
 * measurements and known points. Convert reads the whole file, normalizes line endings and walks
 * the lines in order. STA rows start a new setup and record the station as a known point. BS and
 * SC rows add observations to the current setup, and SC rows that carry coordinates also add known
 * points. Angles and lengths pass through getRad and getLength, which follow mAngles and mLengths;
 * the constructor sets these to grads and meters. The setup being filled is added to the result at
 * the next STA, at the end of the file, or when an error stops parsing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using norrarix.Measurements.SimTrans;
using norrarix.Measurements.Plugin;
namespace norrarix.Measurements.InstrumentFormats
{
    public class SunwayATS120M_TextFormat : ITotalStationPlugin
    {
        private IHost objHost;
        private string mName;
        private string msn;
        private AngleType mAngles;
        private LenghtType mLengths;
        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;
        public event ITotalStationPlugin.MessageEventHandler Message;
        public SunwayATS120M_TextFormat()
        {
            mAngles = AngleType.Grads;
            mLengths = LenghtType.Meters;
        }
        public string Author
        {
            get
            {
                return "Northwind Survey";
            }
        }
        public string FormatName
        {
            get
            {
                return "Sunway ATS-120M Text";
            }
        }
        public string TotalStationName
        {
            get
            {
                return "Sunway ATS-120M";
            }
        }
        public string Version
        {
            get
            {
                return "1.0";
            }
        }
        /// <summary>
        /// Each entry is a file-dialog filter pair in the form description|pattern, and a new list
        /// is built on every get.
        /// </summary>
        public List<string> FileExtensions
        {
            get
            {
                List<string> ret = new List<string>();
                ret.Add("Sunway Text Files (*.txt)|*.txt");
                ret.Add("Sunway CSV Files (*.csv)|*.csv");
                ret.Add("All Files (*.*)|*.*");
                return ret;
            }
        }
        /// <summary>
        /// Joins mName and msn with an S/N label, so a name of A and a serial of 7 give "A S/N:7".
        /// </summary>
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
        /// <summary>
        /// Returns an empty SimFJ when the file does not exist. Otherwise it returns whatever was
        /// parsed, even after an error, which is reported through ErrorOccuredInFile with the
        /// 1-based line number.
        /// </summary>
        public norrarix.Measurements.SimTrans.ISimFJ Convert(string FullPathFileName)
        {
            norrarix.Measurements.SimTrans.ISimSetup objSetup = null;
            norrarix.Measurements.SimTrans.ISimFJ objFJ = new norrarix.Measurements.SimTrans.SimFJ();
            if (My.MyProject.Computer.FileSystem.FileExists(FullPathFileName))
            {
                System.IO.StreamReader r = new System.IO.StreamReader(FullPathFileName);
                string t = r.ReadToEnd();
                r.Close();
                // Bare LF becomes CRLF, then the text is split on CR, so every line after the
                // first keeps a leading "\n". For example "a\nb" becomes "a\r\nb", which splits
                // into "a" and "\nb".
                string[] lines = t.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');
                string[] fields;
                int setupcounter = 0;
                int i = default;
                try
                {
                    for (int x = 0, loopTo = lines.Count() - 1; x <= loopTo; x++)
                    {
                        // Holds the 1-based number of the current line for the error message,
                        // because x is out of scope in the catch.
                        i = x + 1;
                        // Parsing stops at the first blank or whitespace-only line, so records
                        // after it are ignored; Trim also removes the leftover "\n".
                        if (lines[x].Trim() == "")
                            break;
                        // Field positions as used below: 1 is the point code, 2 HA, 3 VA, 4 slope
                        // distance, 5 Y, 6 X, 7 Z and 8 a height.
                        fields = lines[x].Split(',');
                        // Removes the "\n" left at the front of the line by the split, so the
                        // record type matches the case labels.
                        fields[0] = Strings.Replace(fields[0], "\n", "");
                        switch (fields[0].Trim())
                        {
                            case "STA":
                                {
                                    // The previous setup is added to the result before a new one
                                    // replaces it, so no setup is lost.
                                    if (objSetup is object)
                                    {
                                        objFJ.Setups.Add(objSetup);
                                        objSetup = null;
                                        objSetup = new norrarix.Measurements.SimTrans.SimSetup();
                                        setupcounter += 1;
                                        Message?.Invoke("New Setup");
                                    }
                                    else
                                    {
                                        objSetup = new norrarix.Measurements.SimTrans.SimSetup();
                                        setupcounter += 1;
                                        Message?.Invoke("New Setup");
                                    }

                                    // Setups are numbered from 1 in file order, so the third STA
                                    // row gives "Setup:3".
                                    objSetup.Name = "Setup:" + setupcounter.ToString();
                                    objSetup.StationCode = fields[1].Trim();
                                    // The instrument height is parsed directly and is not passed
                                    // through getLength, unlike target heights.
                                    objSetup.InstrumentHeight_InMeters = Conversions.ToDouble(fields[8]);
                                    // The station itself becomes a known point, with X taken from
                                    // field 6 and Y from field 5.
                                    objFJ.KnownPoints.Add(new norrarix.Measurements.SimTrans.SimPoint() { Code = fields[1].Trim(), X = Conversions.ToDouble(fields[6].Trim()), Y = Conversions.ToDouble(fields[5].Trim()), Z = Conversions.ToDouble(fields[7].Trim()) });
                                    break;
                                }

                            // A BS or SC row that comes before any STA row leaves objSetup null.
                            // The Add call then throws, and the catch reports that line.
                            case "BS":
                                {
                                    norrarix.Measurements.SimTrans.ISimMeasurement msr = new norrarix.Measurements.SimTrans.SimMeasurement();
                                    msr.Code = fields[1].Trim();
                                    // Each value is parsed to a double and turned back into a
                                    // string before the unit conversion, so a non-numeric field
                                    // throws at this step.
                                    msr.HA_InRad = getRad(Conversions.ToString(Conversions.ToDouble(fields[2])));
                                    msr.VA_InRad = getRad(Conversions.ToString(Conversions.ToDouble(fields[3])));
                                    msr.SD_InMeters = getLength(Conversions.ToString(Conversions.ToDouble(fields[4])));
                                    msr.TH_InMeters = getLength(Conversions.ToString(Conversions.ToDouble(fields[8])));
                                    objSetup.Measurements.Add(msr);
                                    msr = null;
                                    break;
                                }

                            case "SC":
                                {
                                    // An SC row with an empty HA adds no observation and can still
                                    // add coordinates. An empty X in field 6 skips the known
                                    // point.
                                    if (fields[2].Trim() != "")
                                    {
                                        norrarix.Measurements.SimTrans.ISimMeasurement msr = new norrarix.Measurements.SimTrans.SimMeasurement();
                                        msr.Code = fields[1].Trim();
                                        msr.HA_InRad = getRad(Conversions.ToString(Conversions.ToDouble(fields[2])));
                                        msr.VA_InRad = getRad(Conversions.ToString(Conversions.ToDouble(fields[3])));
                                        msr.SD_InMeters = getLength(Conversions.ToString(Conversions.ToDouble(fields[4])));
                                        msr.TH_InMeters = getLength(Conversions.ToString(Conversions.ToDouble(fields[8])));
                                        objSetup.Measurements.Add(msr);
                                        msr = null;
                                    }

                                    if (fields[6].Trim() != "")
                                        objFJ.KnownPoints.Add(new norrarix.Measurements.SimTrans.SimPoint() { Code = fields[1].Trim(), X = Conversions.ToDouble(fields[6].Trim()), Y = Conversions.ToDouble(fields[5].Trim()), Z = Conversions.ToDouble(fields[7].Trim()) });
                                    break;
                                }
                        }
                    }
                }
                catch (Exception e)
                {
                    // Rows parsed before the failing line stay in the result, and the partly
                    // filled current setup is added as well.
                    ErrorOccuredInFile?.Invoke("Error occured in Line: " + i.ToString());
                    if (objSetup is object)
                    {
                        objFJ.Setups.Add(objSetup);
                        objSetup = null;
                    }

                    return objFJ;
                }

                // Adds the last setup, because only a later STA row or an error would otherwise
                // add it.
                if (objSetup is object)
                {
                    objFJ.Setups.Add(objSetup);
                    objSetup = null;
                }

                return objFJ;
            }

            return objFJ;
        }
        private enum LenghtType
        {
            Feet,
            USFeet,
            Yards,
            Meters
        }
        private enum AngleType
        {
            Grads,
            Degrees,
            Rads,
            Mils
        }
        /// <summary>
        /// Converts a length in the unit set by mLengths into meters. For example, 100 feet give
        /// 30.48 meters and 100 yards give 91.44 meters.
        /// </summary>
        private double getLength(string str)
        {
            double ret = 0;
            switch (mLengths)
            {
                case LenghtType.Meters:
                    {
                        ret = Conversions.ToDouble(str);
                        break;
                    }

                case LenghtType.Feet:
                    {
                        ret = Conversions.ToDouble(str) * 0.3048;
                        break;
                    }

                case LenghtType.Yards:
                    {
                        ret = Conversions.ToDouble(str) * 0.9144;
                        break;
                    }

                case LenghtType.USFeet:
                    {
                        ret = Conversions.ToDouble(str) * 0.3048006096;
                        break;
                    }
            }

            return ret;
        }
        /// <summary>
        /// Converts an angle in the unit set by mAngles into radians. Every enum value has a case.
        /// </summary>
        private double getRad(string str)
        {
            double ret = 0;
            switch (mAngles)
            {
                case AngleType.Grads:
                    {
                        // A full circle is 400 grads, so 100 grads give π/2.
                        ret = Conversions.ToDouble(str) * Math.PI / 200;
                        break;
                    }

                case AngleType.Degrees:
                    {
                        // The degree value is read as packed DDD.MMSS. For 12.3045, intD is 12,
                        // then 30.45 gives intM 30, then 45 gives intS 45. That makes 12 + 30/60 +
                        // 45/3600 = 12.5125 degrees before the conversion to radians.
                        double valu = Conversions.ToDouble(str);
                        double intD = Math.Floor(valu);
                        if (intD > valu)
                            intD -= 1;
                        valu -= intD;
                        valu *= 100d;
                        double intM = Math.Floor(valu);
                        if (intM > valu)
                            intM -= 1;
                        valu -= intM;
                        valu *= 100d;
                        double intS = valu;
                        double ret2 = intD + (intM / 60.0d) + (intS / 3600.0d);
                        ret = ret2 * Math.PI / 180;
                        break;
                    }

                case AngleType.Mils:
                    {
                        // A full circle is 6400 mils, so 1600 mils give π/2.
                        ret = Conversions.ToDouble(str) * Math.PI / 3200;
                        break;
                    }

                case AngleType.Rads:
                    {
                        // Radians are returned unchanged.
                        ret = Conversions.ToDouble(str);
                        break;
                    }
            }

            return ret;
        }
    }
}
