/*
 * Reads a fixed-column text file of survey records and builds a SimFJ of known points and station
 * setups with their observations. Each nonblank row carries a two-character record kind at column
 * 25: "84" closes the current setup and starts a new one at an occupied point, "81" adds a target
 * point, and "21" adds an observation to the current setup. Known points are keyed by trimmed,
 * case-insensitive code, so the first coordinates read for a code win. Lengths are stored in
 * thousandths and angles in hundred-thousandths of a gon, and getRad turns gon into radians. A row
 * that fails to parse stops the read and raises ErrorOccuredInFile, but the setups built up to
 * that point are still returned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using norrarix.Measurements.Plugin;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using norrarix.Measurements.InstrumentFormats.My;
using norrarix.Measurements.SimTrans;

namespace norrarix.Measurements.InstrumentFormats
{

    public class LeicaGSI_Mask3 : ITotalStationPlugin
    {
        private IHost objHost;
        private string mName;
        private string msn;
        public LeicaGSI_Mask3()
        {
        }

        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;

        public event ITotalStationPlugin.MessageEventHandler Message;

        public string Author
        {
            get
            {
                return "Northfield Mapping";
            }
        }

        public string FormatName
        {
            get
            {
                return "GSI Format";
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
                return "2.3.7";
            }
        }

        /// <summary>
        /// Each entry is a file-dialog filter in "description|pattern" form.
        /// </summary>
        public List<string> FileExtensions
        {
            get
            {
                List<string> rt = new List<string>();
                rt.Add("Leica GSI Files (*.gsi)|*.gsi");
                rt.Add("All Files (*.*)|*.*");
                return rt;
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
            var bFileExists = MyProject.Computer.FileSystem.FileExists(FullPathFileName);
            ISimFJ objFJ = new SimFJ();
            ISimSetup objSetup = null;
            // A missing file yields an empty result and raises no error event.
            if (!bFileExists)
                return objFJ;
            string fullFile;
            fullFile = MyProject.Computer.FileSystem.ReadAllText(FullPathFileName);
            // Turning CRLF into LF and back to CRLF makes bare LF endings split like CRLF;
            // splitting on CR then leaves an LF at the start of each later piece, which the loop
            // strips.
            var lines = fullFile.Replace(Constants.vbCrLf, Constants.vbLf).Replace(Constants.vbLf, Constants.vbCrLf).Split(Conversions.ToChar(Constants.vbCr)).ToList();
            var blnUsed = false;
            var intLineNumber = 0;
            try
            {
                foreach (var item in lines)
                {
                    intLineNumber += 1;
                    var row = item.Replace(Conversions.ToString(Constants.vbLf), "");

                    if (row.Trim() == "")
                    {
                    }
                    // It is empty
                    else
                    {
                        // RECORD IDENTIFIER
                        var recordId = row.Substring(25, 2);
                        // A nonblank row shorter than 27 characters makes Substring throw, which
                        // ends the read through the catch block.
                        if (recordId == "84")
                        {
                            // A setup is kept only if it has at least one observation, so a
                            // station row with no observations after it is dropped.
                            if (objSetup is object)
                            {
                                if (objSetup.Measurements.Count > 0)
                                    objFJ.Setups.Add(objSetup);
                                objSetup = null;
                            }
                            string stationCode;
                            stationCode = row.Substring(9, 16);
                            stationCode = CutTrailingZeros(stationCode).Trim();
                            objSetup = new SimSetup
                            {
                                StationCode = stationCode
                            };
                            // For example, a height field of "0000000000001550" becomes "1550" and
                            // then 1.55 m.
                            objSetup.InstrumentHeight_InMeters = Conversions.ToDouble(CutTrailingZeros(row.Substring(105, 16))) / 1000.0d;
                            var objPoint = new SimPoint();
                            // X, Y and Z sit in 16-character fields at columns 33, 57 and 81, each
                            // in thousandths of a meter.
                            objPoint.X = Conversions.ToDouble(CutTrailingZeros(row.Substring(33, 16).Trim())) / 1000.0d;
                            objPoint.Y = Conversions.ToDouble(CutTrailingZeros(row.Substring(57, 16).Trim())) / 1000.0d;
                            objPoint.Z = Conversions.ToDouble(CutTrailingZeros(row.Substring(81, 16).Trim())) / 1000.0d;
                            objPoint.Code = stationCode.Trim();

                            // Add occupied point
                            if (objFJ.KnownPoints.Any(n => n.Code.ToUpper().Trim() == objPoint.Code.ToUpper().Trim()) == false)
                                objFJ.KnownPoints.Add(objPoint);
                            blnUsed = true;
                        }

                        // TARGET POINTS
                        else if (recordId == "81")
                        {
                            var objPoint = new SimPoint();
                            var strPointCode = row.Substring(9, 16);
                            objPoint.Code = CutTrailingZeros(strPointCode).Trim();
                            objPoint.X = Conversions.ToDouble(CutTrailingZeros(row.Substring(33, 16).Trim())) / 1000.0d;
                            objPoint.Y = Conversions.ToDouble(CutTrailingZeros(row.Substring(57, 16).Trim())) / 1000.0d;
                            objPoint.Z = Conversions.ToDouble(CutTrailingZeros(row.Substring(81, 16).Trim())) / 1000.0d;
                            // A target whose code is already known, for example as a station,
                            // keeps its earlier coordinates.
                            if (objFJ.KnownPoints.Any(n => n.Code.ToUpper().Trim() == objPoint.Code.ToUpper().Trim()) == false)
                                objFJ.KnownPoints.Add(objPoint);
                        }

                        // OBSERVATIONS
                        else if (recordId == "21")
                        {
                            var objMeas = new SimMeasurement();
                            objMeas.Code = CutTrailingZeros(row.Substring(9, 16)).Trim();
                            // The angle field is scaled to gon before conversion, so
                            // "0000000010000000" becomes 100 gon, which is π/2 radians.
                            objMeas.HA_InRad = getRad(Conversions.ToString(Conversions.ToDouble(row.Substring(33, 16)) / 100000.0d));
                            objMeas.VA_InRad = getRad(Conversions.ToString(Conversions.ToDouble(row.Substring(57, 16)) / 100000.0d));
                            // Rows longer than 100 characters carry a slope distance at column 81,
                            // and rows of 145 or more also carry a target height at column 129.
                            if (row.Length > 100)
                            {
                                objMeas.SD_InMeters = Conversions.ToDouble(row.Substring(81, 16)) / 1000.0d;
                                if (row.Length >= 145)
                                    objMeas.TH_InMeters = Conversions.ToDouble(row.Substring(129, 16)) / 1000.0d;
                            }
                            else
                            {
                                // With no measured distance, the horizontal distance between the
                                // target and the current station is computed from known
                                // coordinates. For example, points at (0,0) and (3,4) give 5 m.
                                // The vertical angle is set to 100 gon, a level sight, so the
                                // slope distance equals that horizontal distance. If either point
                                // is unknown, the distance is set to -999.
                                var objPointOne = objFJ.KnownPoints.Find(n => n.Code.ToUpper().Trim() == objMeas.Code.ToUpper().Trim());
                                var objPointTwo = objFJ.KnownPoints.Find(n => n.Code.ToUpper().Trim() == objSetup.StationCode.ToUpper().Trim());
                                var isset = false;
                                if (objPointOne is object)
                                {
                                    if (objPointTwo is object)
                                    {
                                        var dist = Math.Sqrt(Math.Pow(objPointOne.X - objPointTwo.X, 2.0d) + Math.Pow(objPointOne.Y - objPointTwo.Y, 2.0d));
                                        objMeas.SD_InMeters = dist;
                                        objMeas.VA_InRad = getRad("100");
                                        objMeas.TH_InMeters = objSetup.InstrumentHeight_InMeters;
                                        isset = true;
                                    }
                                }

                                if (!isset)
                                    objMeas.SD_InMeters = -999.0d;
                            }

                            // An observation row read before any station row has no current setup,
                            // so the read ends here through the catch block.
                            objSetup.Measurements.Add(objMeas);
                            objMeas = null;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The reported number counts the rows read so far, including the one that failed;
                // no later rows are parsed.
                if (ErrorOccuredInFile is object)
                    ErrorOccuredInFile("Error in line: " + intLineNumber.ToString());
            }

            // The last setup is only added here, since no later station row closes it, and, as
            // with other setups, only if it has observations.
            if (objSetup is object)
            {
                if (objSetup.Measurements.Count > 0)
                    objFJ.Setups.Add(objSetup);
                objSetup = null;
            }

            if (objSetup is object)
            {
                objFJ.Setups.Add(objSetup);
                objSetup = null;
            }

            return objFJ;
        }

        /// <summary>
        /// A gon value is multiplied by π/200, so 200 gon becomes π.
        /// </summary>
        private double getRad(string str)
        {
            return Conversions.ToDouble(str) * Math.PI / 200d;
        }

        /// <summary>
        /// Only leading zeros are removed, and at least one character is kept, so "0000" becomes
        /// "0" and "000A12" becomes "A12".
        /// </summary>
        public string CutTrailingZeros(string s)
        {
            while (s.Length > 1 && s.Substring(0, 1) == "0")
                s = s.Substring(1);
            return s;
        }
    }
}
