/*
 * Converts a comma-separated raw file into a SimFJ that holds known points, setups and their
 * measurements. Convert dispatches on the record type in the first field. ReadCO handles CO
 * records and updates the instrument name, serial number and length and angle units. Point records
 * go to KnownPoints, ST opens a new setup, and CP, SS, SO, F1 and F2 add measurements to the open
 * setup. getLength and getRad read mLengths and mAngles at the moment each row is converted, so a
 * units record affects only the rows after it. These settings stay on the instance for later
 * calls. An exception stops the loop, is reported with its line number, and leaves the partial
 * result.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace norrarix.Measurements.InstrumentFormats {
    public class NikonRawFormat2 : norrarix.Measurements.Plugin.ITotalStationPlugin {
        enum AngleType {
            Grads = 0,
            Degrees,
            Rads,
            Mils,

        }
        enum LenghtType {
            Feet = 0,
            USFeet,
            Yards,
            Meters,
        }
        private norrarix.Measurements.Plugin.IHost objHost;
        private string mName;
        private string msn;
        /// <summary>
        /// With no initializer this starts at the enum's zero value, Grads, until a CO record sets
        /// it. Convert never resets either unit field.
        /// </summary>
        AngleType mAngles;
        LenghtType mLengths = LenghtType.Meters;
        public NikonRawFormat2()
            : base() {

        }
        public string Author {
            get { return "Example Surveying Tools"; }
        }
        public string FormatName {
            get { return "Raw Format 2"; }
        }
        public string TotalStationName {
            get { return "Nikon NPL"; }
        }
        public string Version {
            get { return "3.0"; }
        }


        public List<string> FileExtensions {
            get {
                List<string> lst = new List<string>();
                lst.Add("Nikon Files (*.nik)|*.nik");
                lst.Add("All Files (*.*)|*.*");
                return lst;
            }
        }
        public string InstrumentName {
            get { return mName + " S/N:" + msn; }
        }


        public void Initialize(norrarix.Measurements.Plugin.IHost Host) {
            objHost = Host;
        }

        /// <summary>
        /// Expects text such as "Dist Units: Metres". Text without a colon is ignored, only the
        /// text between the first and second colon is taken as the value, and an unknown key or
        /// unit name leaves the current settings unchanged.
        /// </summary>
        private void ReadCO(string co) {
            string[] arr = co.Split(':');
            if ((arr.Count()<2 ))
                return;
            switch (arr[0]) {
                case "Instrument":
                    mName = arr[1].Trim();
                    break;
                case "Dist Units":
                    string du = arr[1].Trim();
                    switch (du) {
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
                    string au = arr[1].Trim();
                    switch (au) {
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
                    msn = arr[1].Trim();
                break;
            }
        }
        public norrarix.Measurements.SimTrans.ISimFJ Convert(string  FullPathFileName) {
            int setupCount = 0;
            if (Microsoft.VisualBasic.FileIO.FileSystem.FileExists(FullPathFileName) == false) {
                return new norrarix.Measurements.SimTrans.SimFJ();
            }

            norrarix.Measurements.SimTrans.ISimFJ FJ  = new norrarix.Measurements.SimTrans.SimFJ();
            norrarix.Measurements.SimTrans.ISimSetup setup = null;
            norrarix.Measurements.SimTrans.ISimMeasurement meas ;
            norrarix.Measurements.SimTrans.ISimPoint point;
            StreamReader str = new StreamReader(FullPathFileName);
            string data = str.ReadToEnd();
            str.Close();
            // Line endings are normalized to CRLF and split at CR, so each row after the first
            // begins with a line feed, which the Replace on Fields[0] removes.
            string[] arr = data.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');
            string[] Fields;
            int lineNumber = 0;
            try
            {
                for (int i = 0; i <= arr.Count() - 1; i++)
                {
                    // lineNumber is the 1-based row reported if the catch runs.
                    lineNumber = i + 1;
                    Fields = arr[i].Split(',');
                    Fields[0] = Strings.Replace(Fields[0], "\n", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);

                    // Rows with any other record type, blank rows included, match no case and are
                    // skipped.
                    switch (Fields[0].Trim())
                    {

                        case "CO":

                            // Units set by this record apply only to rows that come after it.
                            ReadCO(Fields[1].Trim());
                            break;
                        // The code is in field 1, X, Y and Z are in fields 3 to 5, and the
                        // description is in field 6. Coordinates are stored as read without
                        // getLength, and an empty Z becomes 0.
                        case "MP":
                        case "UP":
                        case "CC":
                        case "RE":
                            point = new norrarix.Measurements.SimTrans.SimPoint();
                            point.Code = Strings.Trim(Fields[1]);
                            point.X = Conversions.ToDouble(Strings.Trim(Fields[3]));
                            point.Y = Conversions.ToDouble(Strings.Trim(Fields[4]));
                            if ((Fields[5].Trim() == ""))
                                point.Z = 0.00;
                            else
                            {
                                point.Z = Conversions.ToDouble(Strings.Trim(Fields[5]));
                            }

                            point.Description = Strings.Trim(Fields[6]);
                            FJ.KnownPoints.Add(point);
                            point = null;
                            break;
                        // Any open setup is stored before the next one starts, and setups are
                        // numbered from 1 in the order of their ST rows. The instrument height in
                        // field 5 goes through getLength.
                        case "ST":
                            {
                                if (setup is object)
                                {
                                    FJ.Setups.Add(setup);
                                    setup = null;
                                    setup = new norrarix.Measurements.SimTrans.SimSetup();
                                    setupCount += 1;
                                    Message?.Invoke("New Setup");
                                }
                                else
                                {
                                    setup = new norrarix.Measurements.SimTrans.SimSetup();
                                    setupCount += 1;
                                    Message?.Invoke("New Setup");
                                }

                                setup.Name = "Setup:" + setupCount;
                                setup.StationCode = Strings.Trim(Fields[1]);
                                setup.InstrumentHeight_InMeters = getLength(Strings.Trim(Fields[5]));
                                break;
                            }

                        // Fields are code 1, target height 3, slope distance 4, horizontal angle
                        // 5, vertical angle 6 and description 8. An empty distance is stored as
                        // -999 instead of being converted.
                        case "CP":
                            {
                                meas = new norrarix.Measurements.SimTrans.SimMeasurement();
                                meas.Code = Strings.Trim(Fields[1]);
                                meas.TH_InMeters = getLength(Strings.Trim(Fields[3]));
                                if ((Fields[4].Trim() != "")) meas.SD_InMeters = getLength(Strings.Trim(Fields[4]));
                                else
                                {
                                    meas.SD_InMeters = -999;
                                }

                                meas.HA_InRad = getRad(Strings.Trim(Fields[5]));
                                meas.VA_InRad = getRad(Strings.Trim(Fields[6]));
                                meas.Description = Strings.Trim(Fields[8]);
                                // Every measurement case needs a setup opened by an earlier ST
                                // row. Without one, setup is null and the catch reports this row.
                                setup.Measurements.Add(meas);
                                meas = null;
                                break;
                            }

                        // Like CP with each field after the code one place earlier: target height
                        // 2, distance 3, angles 4 and 5, and description 7.
                        case "SS":
                            {
                                meas = new norrarix.Measurements.SimTrans.SimMeasurement();
                                meas.Code = Strings.Trim(Fields[1]);
                                meas.TH_InMeters = getLength(Strings.Trim(Fields[2]));
                                if ((Fields[3].Trim() != "")) meas.SD_InMeters = getLength(Strings.Trim(Fields[3]));
                                else
                                {
                                    meas.SD_InMeters = -999;
                                }

                                meas.HA_InRad = getRad(Strings.Trim(Fields[4]));
                                meas.VA_InRad = getRad(Strings.Trim(Fields[5]));
                                meas.Description = Strings.Trim(Fields[7]);
                                setup.Measurements.Add(meas);
                                meas = null;
                                break;
                            }

                        // Uses the same field positions as CP, but no description is read.
                        case "SO":
                            {
                                meas = new norrarix.Measurements.SimTrans.SimMeasurement();
                                meas.Code = Strings.Trim(Fields[1]);
                                meas.TH_InMeters = getLength(Strings.Trim(Fields[3]));
                                if ((Fields[4].Trim() != "")) meas.SD_InMeters = getLength(Strings.Trim(Fields[4]));
                                else
                                {
                                    meas.SD_InMeters = -999;
                                }

                                meas.HA_InRad = getRad(Strings.Trim(Fields[5]));
                                meas.VA_InRad = getRad(Strings.Trim(Fields[6]));
                                setup.Measurements.Add(meas);
                                meas = null;
                                break;
                            }

                        // Uses the same positions as SS with no description, and a message is sent
                        // for each row added.
                        case "F1":
                        case "F2":
                            {
                                meas = new norrarix.Measurements.SimTrans.SimMeasurement();
                                meas.Code = Strings.Trim(Fields[1]);
                                meas.TH_InMeters = getLength(Strings.Trim(Fields[2]));
                                if ((Fields[3].Trim() != "")) meas.SD_InMeters = getLength(Strings.Trim(Fields[3]));
                                else
                                {
                                    meas.SD_InMeters = -999;
                                }

                                meas.HA_InRad = getRad(Strings.Trim(Fields[4]));
                                meas.VA_InRad = getRad(Strings.Trim(Fields[5]));
                                setup.Measurements.Add(meas);
                                Message?.Invoke("F1 (orientation measurement added.");
                                meas = null;
                                break;
                            }
                    }
                }
            }
            catch (Exception)
            {
                // Reports the current row and stores the open setup, so the caller gets the
                // partial result instead of the exception.
                ErrorOccuredInFile?.Invoke("Error occured in Line: " + lineNumber);
                if ((setup is object))
                {
                    FJ.Setups.Add(setup);
                    setup = null;
                }

                return FJ;
            }

            // The last setup has no later ST row to store it, so it is added here.
            if ((setup is object))
            {
                FJ.Setups.Add(setup);
                setup = null;
            }

            return FJ;
        }
        /// <summary>
        /// Converts to meters by the last Dist Units setting, so 10 US feet give 3.048006096
        /// meters.
        /// </summary>
        private double getLength(string str) {
            switch (mLengths) {
                case LenghtType.Meters:
                    return Conversions.ToDouble(str);
                case LenghtType.Feet:
                    return Conversions.ToDouble(str) * 0.3048;
                case LenghtType.Yards:
                    return Conversions.ToDouble(str) * 0.9144;
                case LenghtType.USFeet:
                    return Conversions.ToDouble(str) * 0.3048006096;
            }
            return 0;
        }
        private double getRad(string str) {
            switch (mAngles) {
                case AngleType.Grads:
                    // A gon is π/200 radians, so 100 gons give π/2.
                    return Conversions.ToDouble(str) * Math.PI / 200;
                case AngleType.Degrees:
                    double val = Conversions.ToDouble(str);
                    double d = Math.Floor(val);
                    // The value is read as DDD.MMSS. For 123.4530, d is 123, and the remainder
                    // times 100, rounded to eight places, gives 45.3, so m is 45. The remaining
                    // 0.3 times 100 gives 30 seconds, for 123.758333 degrees or about 2.160
                    // radians. The rounding keeps a value such as 45 from arriving as 44.999...,
                    // which would lose a minute to Floor.
                    if (d > val) d--; val -= d; val = Math.Round(val * 100, 8);
                    double m = Math.Floor(val);
                    if (m > val) m--; val -= m; val *= 100;
                    double s = val;
                    double ret = d + m / 60 + s / 3600;
                    return ret * Math.PI / 180;
                case AngleType.Mils:
                    // A mil here is π/3200 radians, matching the 6400 mils of a full circle in the
                    // Mils 6400 unit.
                    return Conversions.ToDouble(str) * Math.PI / 3200;
                case AngleType.Rads:
                    return Conversions.ToDouble(str);
            }
            return 0;
        }




        /// <summary>
        /// Raised by the catch in Convert with the number of the row that failed.
        /// </summary>
        public event norrarix.Measurements.Plugin.ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;

        /// <summary>
        /// Raised for each new setup and each F1 or F2 row.
        /// </summary>
        public event norrarix.Measurements.Plugin.ITotalStationPlugin.MessageEventHandler Message;
    }
}
