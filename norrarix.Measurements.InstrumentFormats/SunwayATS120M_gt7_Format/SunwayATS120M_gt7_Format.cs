/*
 * Converts a comma-, tab- or space-separated gt7 survey text file into an ISimFJ holding setups,
 * known points and measurements. Convert reads the whole file, splits it into lines and reads each
 * line's first token as a record type. STN opens a setup, XYZ adds a known point, BS and SS start
 * a measurement, and SD completes it. Convert and the unit helpers share the pending setup, the
 * measurement and the current point code, so records must arrive in that order. Distances and
 * angles pass through getLength and getRad, which scale by the unit fields set in the constructor.
 */
using norrarix.Measurements.Plugin;
using norrarix.Measurements.SimTrans;
using System;
using System.Collections.Generic;

namespace norrarix.Measurements.InstrumentFormats
{
    /// <summary>
    /// This Class read Sunway gt7 file
    /// </summary>
    public class SunwayATS120M_gt7_Format : ITotalStationPlugin
    {
        /// <summary>
        /// Host handed over by Initialize.
        /// </summary>
        private IHost objHost;

        #region ITotalStationPlugin Implementation

        #region Format Parameters
        private string mName;
        #endregion

        #region Instrument Parameters
        string msn;
        private enum AngleType
        {
            Grads = 0,
            Degrees = 1,
            Rads = 2,
            Mils = 3
        }

        /// <summary>
        /// Read only by getRad and set only by the constructor, so input angles are always read as
        /// grads.
        /// </summary>
        AngleType mAngles; //Input File Angles Type
        private enum LenghtType
        {
            Feet = 0,
            USFeet = 1,
            Yards = 2,
            Meters = 3
        }

        /// <summary>
        /// Read only by getLength and set only by the constructor, so input lengths are always read
        /// as meters.
        /// </summary>
        LenghtType mLengths; //Input File Lengths Type
        #endregion

        #region Events
        /// <summary>
        /// Raised once, with the 1-based line number, when a line throws and parsing stops.
        /// </summary>
        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;
        #endregion

        /// <summary>
        /// Raised each time an STN record opens a new setup.
        /// </summary>
        public event ITotalStationPlugin.MessageEventHandler Message;
        #endregion

        #region Constructor
        /// <summary>
        /// constructor
        /// </summary>
        public SunwayATS120M_gt7_Format()
        {
            //Instrument Section
            mAngles = AngleType.Grads;
            mLengths = LenghtType.Meters;
        }
        #endregion
        #region Properties
        public string Author
        {
            get
            {
                return "Recap";
            }
        }

        public string FormatName
        {
            get
            {
                return "Sunway ATS-120M gt7 format";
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
        /// Each entry uses the "description|pattern" file-dialog filter form, and a new list is
        /// built on every read.
        /// </summary>
        public List<string> FileExtensions
        {
            get 
            {
                var functionReturnValue = new List<string>();
                functionReturnValue.Add("Sunway gt7 Files (*.gt7)|*.gt7");
                functionReturnValue.Add("All Files (*.*)|*.*");
                return functionReturnValue;
            }
        }

        /// <summary>
        /// String concatenation treats a null mName or msn as empty.
        /// </summary>
        public string InstrumentName
        {
            get
            {
                return mName + " S/N:" + msn;
            }
        }
        #endregion

        #region Methods
        public void Initialize(IHost Host)
        {
            objHost = Host;
        }

        /// <summary>
        /// A missing file is not an error: it returns an empty SimFJ without raising any event.
        /// </summary>
        public ISimFJ Convert(string FullPathFileName)
        {
            ISimMeasurement measurement = null;
            ISimSetup setup = null;
            bool fileExists;
            ISimFJ objFJ = new SimFJ();
            fileExists = System.IO.File.Exists(FullPathFileName);
            if (!fileExists)
            {
                return objFJ;
            }
            else
            {
                //Initialize Variables
                int setupCount = 0;
                string strFile;
                string[] strLine;
                string[] strData;
                int lineNumber = 0;
                string pointCode = "None";
                //read gt7
                using (var reader = new System.IO.StreamReader(FullPathFileName))
                {
                    strFile = reader.ReadToEnd();
                }
                // Normalizing to "\r\n" and splitting on '\r' leaves every line after the first
                // starting with "\n", which is stripped from the first token below. A trailing
                // newline yields a final "\n" element, and it trims to empty.
                strLine = strFile.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');
                try
                {
                    // Upper bound is inclusive, so i runs over every index of strLine.
                    var loopTo2 =  System.Linq.Enumerable.Count(strLine) - 1;
                    for (int i = 0; i <= loopTo2; i = checked(i + 1))
                    {
                        // Kept 1-based and outside the loop so the catch block can report the line
                        // that failed.
                        lineNumber = checked(i + 1);
                        // The first blank line ends parsing, so any records after it are ignored.
                        if (string.CompareOrdinal(strLine[i].Trim(), "") == 0)
                        {
                            //IsEmpty for Point
                            break;
                        }
                        else
                        {
                            // RemoveEmptyEntries means runs of separators, such as ", " or several
                            // spaces, count as one.
                            var separators = new List<char> { ',', '\t', ' ' };

                            System.StringSplitOptions splitOptions = System.StringSplitOptions.RemoveEmptyEntries;
                            strData = strLine[i].Split(separators.ToArray(), splitOptions);
                            strData[0] = Microsoft.VisualBasic.Strings.Replace(strData[0], "\n", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                            // Record types are matched case-sensitively. Lines with other types
                            // fall through every branch and are skipped.
                            string recordType = strData[0].Trim();
                            if (string.CompareOrdinal(recordType, "STN") == 0)
                            {
                                //Station
                                if ((setup != null))
                                {
                                    // The finished setup is stored only when the next STN arrives.
                                    // The last one is stored after the loop or in the catch block.
                                    objFJ.Setups.Add(setup);
                                    setup = null;
                                    setup = new SimSetup();
                                    setupCount = checked(setupCount + 1);
                                    Message?.Invoke("New Setup");
                                }
                                else
                                {
                                    setup = new SimSetup();
                                    setupCount = checked(setupCount + 1);
                                    Message?.Invoke("New Setup");
                                }
                                // setupCount numbers setups from 1, so the third STN gives
                                // "Setup:3".
                                setup.Name = "Setup:" + setupCount.ToString();
                                setup.StationCode = strData[1].Trim();
                                // An XYZ record right after this STN takes the station code, e.g.
                                // "STN,A,1.5" then "XYZ,…" gives known point A.
                                pointCode = setup.StationCode;
                                // Unlike target heights, the instrument height is not passed
                                // through getLength.
                                setup.InstrumentHeight_InMeters = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[2]);
                            }
                            else if (string.CompareOrdinal(recordType, "XYZ") == 0)
                            {
                                //StationCoord
                                objFJ.KnownPoints.Add(new SimPoint() { Code = pointCode, X = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[1].Trim()), Y = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[2].Trim()), Z = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[3].Trim()) });
                            }
                            else if (string.CompareOrdinal(recordType, "BS") == 0)
                            {
                                //Backsight
                                pointCode = strData[1].Trim();
                                // BS and SS build the same pending measurement. A second BS or SS
                                // before an SD replaces it, dropping the earlier one.
                                measurement = new SimMeasurement();
                                measurement.Code = pointCode;
                                // The field is parsed to double and back to text, so a value that
                                // won't parse throws here before any unit scaling.
                                measurement.TH_InMeters = getLength(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[2])));
                            }
                            else if (string.CompareOrdinal(recordType, "SS") == 0)
                            {
                                //Fore Sight
                                pointCode = strData[1].Trim();
                                measurement = new SimMeasurement();
                                measurement.Code = pointCode;
                                // Target height is field 2, scaled by the current length unit.
                                measurement.TH_InMeters = getLength(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[2])));
                            }
                            else if (string.CompareOrdinal(recordType, "SD") == 0)
                            {
                                //Observation
                                if ((measurement != null))
                                {
                                    // Fields are horizontal angle, vertical angle and slope
                                    // distance, in that order.
                                    measurement.HA_InRad = getRad(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[1]))); //HA
                                    measurement.VA_InRad = getRad(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[2]))); //VA
                                    measurement.SD_InMeters = getLength(Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(strData[3]))); //Slope Distance
                                    // If no STN has come yet, setup is null, and this call throws
                                    // into the catch block.
                                    setup.Measurements.Add(measurement);
                                    // Clearing it means an SD with no new BS or SS before it is
                                    // ignored.
                                    measurement = null;
                                }
                            }
                        }
                    }
                }
                catch (Exception)
                {
                    ErrorOccuredInFile?.Invoke("Error occured in Line: " + lineNumber.ToString());
                    if ((setup != null))
                    {
                        // The pending setup is stored so its completed measurements are not lost.
                        // A measurement still waiting for its SD is dropped.
                        objFJ.Setups.Add(setup);
                        setup = null;
                    }
                    return objFJ;
                }
                //Save Last Setup
                if ((setup != null))
                {
                    objFJ.Setups.Add(setup);
                    setup = null;
                }
                return objFJ;
            }
        }

        /// <summary>
        /// Converts a numeric string in the current length unit to meters, e.g. 10 feet gives
        /// 3.048.
        /// </summary>
        private double getLength(string str)
        {
            double functionReturnValue = default;
            switch (mLengths)
            {
                case LenghtType.Meters:
                    {
                        // Meters need no scaling. Other unit values match no case and return 0.
                        functionReturnValue = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str);
                        break;
                    }
                case LenghtType.Feet:
                    {
                        functionReturnValue = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * 0.3048; // Convert feet to meter
                        break;
                    }
                case LenghtType.Yards:
                    {
                        functionReturnValue = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * 0.9144; //convert Yard to meter
                        break;
                    }
                case LenghtType.USFeet:
                    {
                        // The US survey foot is slightly longer than the international foot, e.g.
                        // 1000 US ft gives about 304.8006 m.
                        functionReturnValue = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * 0.3048006096; //Convert US Feet to meter
                        break;
                    }
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Converts a numeric string in the current angle unit to radians.
        /// </summary>
        private double getRad(string str)
        {
            double functionReturnValue = default;
            switch (mAngles)
            {
                case AngleType.Grads:
                    {
                        // A full circle is 400 grads, so 100 grads gives π/2.
                        functionReturnValue = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * System.Math.PI / 200;
                        break;
                    }
                // The value is read as packed degrees, minutes and seconds, not as decimal
                // degrees.
                case AngleType.Degrees:
                    {
                        // xDD.MMSSss
                        double c;
                        c = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str);
                        // Extract Degrees
                        double dd;
                        double mm;
                        double ss;
                        double decimalDegrees;
                        dd = System.Math.Floor(c); //Get the integer part
                        if (dd > c)
                            dd -= 1;
                        // With 12.3045, dd is 12 and c becomes 30.45. Then mm is 30 and ss is 45,
                        // giving 12.5125 degrees.
                        c -= dd; //fraction part
                        c *= 100;
                        // Extract Minutes
                        mm = System.Math.Floor(c);
                        if (mm > c)
                            mm -= 1;
                        c -= mm;
                        c *= 100;
                        // Extract Seconds
                        ss = c;
                        // Minutes and seconds are taken as base-60 parts of a degree, so values of
                        // 60 or more still add on without carrying.
                        decimalDegrees = dd + mm / 60 + ss / 3600;
                        functionReturnValue = decimalDegrees * System.Math.PI / 180;
                        break;
                    }
                case AngleType.Mils:
                    {
                        // A full circle is 6400 mils, so 3200 mils gives π.
                        functionReturnValue = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str) * System.Math.PI / 3200;
                        break;
                    }
                case AngleType.Rads:
                    {
                        functionReturnValue = Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(str);
                        break;
                    }
            }

            return functionReturnValue;
        }
        #endregion
    }
}
