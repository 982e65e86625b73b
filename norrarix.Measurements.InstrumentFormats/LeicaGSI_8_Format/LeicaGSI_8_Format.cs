/*
 * Converts a GSI 8 text file into a SimFJ of setups and measurements. Convert splits each row into
 * space-separated words. GetParts splits a word at its first sign into an index part and a data
 * part, and GetCode takes the first two characters of the index to choose how the row is read. A
 * 41 row whose data is OCUPAR closes the open setup and starts a new one, and 11 rows add
 * measurements to it, using GetRad and GetLength according to mAngles and mLengths. An exception
 * ends the loop with an ErrorOccuredInFile report and returns what was read so far.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using System.Diagnostics;
using norrarix.Measurements.Plugin;
using norrarix.Measurements.SimTrans;
using norrarix.Measurements.InstrumentFormats;
using norrarix.Measurements.InstrumentFormats.My;

namespace norrarix.Measurements.InstrumentFormats {
    public class LeicaGSI_8_Format : ITotalStationPlugin {
        IHost objHost;
        string mName;
        string msn;

        private enum AngleType {
            Grads,
            Degrees,
            Rads,
            Mils,
        }

        private enum LenghtType {
            Feet,
            USFeet,
            Yards,
            Meters,
        }

        private AngleType mAngles = AngleType.Grads;
        private LenghtType mLengths = LenghtType.Meters;

        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;

        public event ITotalStationPlugin.MessageEventHandler Message;

        public string Author {
            get {
                return "Fieldline";
            }
        }

        public string FormatName {
            get {
                return "GSI 8";
            }
        }

        public string TotalStationName {
            get {
                return "SANDING ARC5 / ARC6";
            }
        }

        public string Version {
            get {
                return "1.0";
            }
        }

        public List<string> FileExtensions {
            get {
                List<string> retVal = new List<string>();
                retVal.Add("SANDING / LEICA (*.GSI)|*.GSI");
                retVal.Add("All Files (*.*)|*.*");
                return retVal;
            }
        }

        public string InstrumentName {
            get {
                return mName + " S/N:" + msn;
            }
        }

        public void Initialize(IHost Host) {
            objHost = Host;
        }

        public ISimFJ Convert(string FullPathFileName) {
            bool fileExists = default(bool);
            ISimFJ retVal = new SimFJ();
            fileExists = My.MyProject.Computer.FileSystem.FileExists(FullPathFileName);
            if (!fileExists)
                return retVal;

            System.IO.StreamReader stream = new System.IO.StreamReader(FullPathFileName);
            string text = stream.ReadToEnd();
            stream.Close();
            // Line endings are normalized to CRLF and the text is split at each CR. Every row
            // after the first therefore starts with a line feed, which Trim removes where a row is
            // tested or its first word is parsed.
            string[] rows = text.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');

            int idx = 0;
            int setupCount = 0;

            ISimSetup setup = default(ISimSetup);

            string referenceCode = "";

            int numberOfLines = 0;
            int i = 0;
			
            try
			{
				numberOfLines = rows.Count();

                for (i = 0; i <= numberOfLines - 1; i++)
				{
					// idx is the 1-based number of the current row, reported if the catch runs.
					idx = i + 1;

                    // is there a new line?
                    if (rows[i].Trim() == "")
					{
						// end the process
						break;
					}

                    // split the line at the spaces
                    string[] columns = rows[i].Split(' ');

                    // if no columns are available, end the process
                    if (columns.Length < 3)
					{
						// A blank row, including the one left by a final line ending, or a row of
						// fewer than three words ends the loop, so later rows are not read.
						break;
					}

                    // For example, "410001+0000OCUPAR" gives the index "410001" and the data
                    // "0000OCUPAR", and GetCode keeps "41".
                    Tuple<string, string> parts = GetParts(columns[0].Trim());
                    string code = GetCode(parts.Item1);

                    // Sanding begins process
                    if (code == "41")
					{
						// Zeros are cut before comparing, so "0000OCUPAR" matches. The open setup
						// is stored before a new one replaces it.
						if (CutLeadingZeros(parts.Item2.Trim()) == "OCUPAR")
						{
							if (setup != null)
							{
								retVal.Setups.Add(setup);
								setup = null;
							}

						    setup = new SimSetup(); 

						    setupCount = setupCount + 1;

                            Message?.Invoke("New Setup");

						    setup.Name = "Setup:" + setupCount;


						    // The station code comes from the second word. The instrument height
						    // comes from the fourth word divided by 1000, so 1550 gives 1.55.
						    setup.StationCode = CutLeadingZeros(GetParts(columns[1]).Item2);

						    setup.InstrumentHeight_InMeters = System.Convert.ToDouble(CutLeadingZeros(GetParts(columns[3]).Item2)) / 1000;
                        }
                        else if (CutLeadingZeros(parts.Item2.Trim()) == "RE")
                            referenceCode = CutLeadingZeros(GetParts(columns[1]).Item2);
					}

					// measurements
					if (code == "11")
					{
                        ISimMeasurement mm = new SimMeasurement();
                        mm.Code = CutLeadingZeros(GetParts(columns[0]).Item2);
                        // Angle data is divided by 100000 before GetRad, so 10000000 gives 100
                        // grads, or π/2 radians. The lengths from the fourth and eighth words are
                        // divided by 1000.
                        mm.HA_InRad = GetRad(System.Convert.ToString(System.Convert.ToDouble(CutLeadingZeros(GetParts(columns[1]).Item2)) / 100000));
                        mm.VA_InRad = GetRad(System.Convert.ToString(System.Convert.ToDouble(CutLeadingZeros(GetParts(columns[2]).Item2)) / 100000));
                        mm.SD_InMeters = GetLength(System.Convert.ToString(System.Convert.ToDouble(CutLeadingZeros(GetParts(columns[3]).Item2)) / 1000));
                        mm.TH_InMeters = GetLength(System.Convert.ToString(System.Convert.ToDouble(CutLeadingZeros(GetParts(columns[7]).Item2)) / 1000));

                        // If no OCUPAR row came first, setup is null here and the exception goes
                        // to the catch, which reports this row.
                        setup.Measurements.Add(mm);
                        mm = null;
					}
				}


            }
		    catch (Exception ex)
			{

				// The setup being built is still stored, so the result keeps everything read
				// before the failing row.
				ErrorOccuredInFile?.Invoke("Error occured in Line: " + idx);
				if (setup != null)
				{
					retVal.Setups.Add(setup);
					setup = null;
				}

				return retVal;
			}



			if (setup != null)
			{
				retVal.Setups.Add(setup);
				setup = null;
			}

			return retVal;
        }

        /// <summary>
        /// Multiplies by the length of the unit in meters, so 100 feet give 30.48 meters.
        /// </summary>
        private double GetLength(string str) {
            double retVal = 0;

            switch (mLengths) {
                case LenghtType.Meters:
                    retVal = System.Convert.ToDouble(str);
                    break;
                case LenghtType.Feet:
                    retVal = System.Convert.ToDouble(str) * 0.3048;
                    break;
                case LenghtType.Yards:
                    retVal = System.Convert.ToDouble(str) * 0.9144;
                    break;
                case LenghtType.USFeet:
                    retVal = System.Convert.ToDouble(str) * 0.3048006096;
                    break;
            }

            return retVal;
        }

        private double GetRad(string str) {
            double retVal = 0;

            switch (mAngles) {
                case AngleType.Grads:
                    retVal = System.Convert.ToDouble(str) * Math.PI / 200;
                    break;
                // The value is read as ddd.mmss: 123.4530 gives 123 degrees, 45 minutes and 30
                // seconds, which is 123.758333 degrees or about 2.160 radians.
                case AngleType.Degrees:
                    // ddd.mmsss
                    double dms = System.Convert.ToDouble(str);

                    // retrieving the integer part
                    double dDegrees = Math.Floor(dms);

                    // rounding always down
                    if (dDegrees > dms)
                        dDegrees -= 1;

                    // remove the degrees
                    dms -= dDegrees;

                    // shift 2 characters to the left
                    dms *= 100;

                    // retrieving the integer part
                    double dminutes = Math.Floor(dms);

                    // rounding always down
                    if (dminutes > dms)
                        dminutes -= 1;

                    // rmeove the minutes
                    dms -= dminutes;

                    // shift 2 characters to the left
                    dms *= 100;

                    double dSeconds = dms;
                    double deg = dDegrees + dminutes / 60 + dSeconds / 3600;
                    retVal = deg * Math.PI / 180;
                    break;
                case AngleType.Mils:
                    retVal = System.Convert.ToDouble(str) * Math.PI / 3200;
                    break;
                case AngleType.Rads:
                    retVal = System.Convert.ToDouble(str);
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// A string shorter than two characters throws ArgumentOutOfRangeException.
        /// </summary>
        private string GetCode(string str) {
            // 11, 41, ....
            return str.Substring(0, 2);
        }

        /// <summary>
        /// For example, "83..16-00001234" gives ("83..16", "-00001234"). A word with no sign throws
        /// in the index lookup, so every word passed here must contain + or -.
        /// </summary>
        private Tuple<string, string> GetParts(string str) {
            // The sign after the word index starts the data; a minus stays with the value.
            string[] items = str.Split(new[] { '+', '-' }, 2);
            return new Tuple<string, string>(items[0], (str[items[0].Length] == '-' ? "-" : "") + items[1]);
        }

        /// <summary>
        /// Returns the string from its first non-zero character, so "001550" gives "1550". A string
        /// of only zeros, or one starting with a minus, comes back unchanged.
        /// </summary>
        private string CutLeadingZeros(string str) {

            int idx = 0;

			int lengthMinus1 = str.Length - 1;
			for (int i = 0; i <= lengthMinus1; i++)
			{
				if (System.Convert.ToString(str[i]) != "0")
				{
					idx = i;
					break;
				}
			}

			return str.Substring(idx);
        }
    }
}
