/*
 * Reads a comma-separated e-Survey data file into an ISimFJ of known points and setups. Convert
 * dispatches each line on its trimmed first field. CO lines go to ReadCO, which sets the name, the
 * serial number and the units that getRad and getLength apply to later lines. C lines close the
 * open setup, open a new one and add the station as a known point, E lines add measurements to the
 * open setup, and B lines add known points.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace norrarix.Measurements.InstrumentFormats
{
    public class eSurveyE3 : Plugin.ITotalStationPlugin
    {
        private Plugin.IHost objHost;

        /// <summary>
        /// Selects the formula in getRad. mAngles has no initializer, so it starts as Grads, the
        /// first member.
        /// </summary>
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

        private string mName;
        private string msn;
        /// <summary>
        /// Unit state persists on the instance across Convert calls, and only ReadCO changes it.
        /// </summary>
        private AngleType mAngles;
        private LenghtType mLengths = LenghtType.Meters;

        public event Plugin.ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;
        public event Plugin.ITotalStationPlugin.MessageEventHandler Message;


        /// <summary>
        /// Author of the plugin
        /// </summary>
        public string Author
        {
            get
            {
                return "Contoso Mapping";
            }
        }

        /// <summary>
        /// Name of the data format of this plugin (not the name of the instrument).  
        /// </summary>
        /// <value>Should be unique over all plugins.</value>
        public string FormatName
        {
            get
            {
                return "Dat Format";
            }
        }

        /// <summary>
        /// Name of the total station type that this plugin is able to convert.
        /// </summary>
        /// <remarks>Example: SOKKIA SDR 33</remarks>
        public string TotalStationName
        {
            get
            {
                return "e-Survey E3";
            }
        }

        /// <summary>
        /// Version of this Plugin
        /// </summary>
        public string Version
        {
            get
            {
                return "1.0";
            }
        }

        /// <summary>
        /// file extension for file filter
        /// </summary>
        public List<string> FileExtensions
        {
            get
            {
                List<string> lstFilter = new List<string>();
                lstFilter.Add("e-Survey Files (*.dat)|*.dat");
                lstFilter.Add("All Files (*.*)|*.*");
                return lstFilter;
            }
        }


        /// <summary>
        /// Joins the values ReadCO stored. With no Instrument or S/N lines, both null parts read as
        /// empty.
        /// </summary>
        public string InstrumentName
        {
            get
            {
                return mName + " S/N:" + msn;
            }
        }

        public void Initialize(Plugin.IHost Host)
        {
            objHost = Host;
        }

        /// <summary>
        /// Splits CO text at colons and acts on the first two parts. For example, "Dist Units: Feet
        /// US" sets mLengths to USFeet. The key must match exactly without trimming, and an
        /// unrecognised key or unit name leaves the state unchanged.
        /// </summary>
        private void ReadCO(string co)
        {
            string[] linevalues;
            linevalues = co.Split(':');

            if (linevalues.Length < 2) return;
            switch (linevalues[0])
            {
                case "Instrument": mName = linevalues[1].Trim(); break;
                case "S/N": msn = linevalues[1].Trim(); break;
                case "Angle Units":
                    switch (linevalues[1].Trim())
                    {
                        case "Gons": mAngles = AngleType.Grads; break;
                        case "DDDMMSS": mAngles = AngleType.Degrees; break;
                        case "Rads":
                        case "Radians": mAngles = AngleType.Rads; break;
                        case "Mils 6400": mAngles = AngleType.Mils; break;
                    }
                    break;
                case "Dist Units":
                    switch (linevalues[1].Trim())
                    {
                        case "Metres": mLengths = LenghtType.Meters; break;
                        case "Feet INTL": mLengths = LenghtType.Feet; break;
                        case "Feet US": mLengths = LenghtType.USFeet; break;
                        case "Yards": mLengths = LenghtType.Yards; break;
                    }
                    break;
            }
        }

        /// <summary>
        /// Returns an empty result for a missing file. Otherwise it returns the points and setups
        /// read up to the end or to the first failing line, including the setup open at that
        /// moment.
        /// </summary>
        public SimTrans.ISimFJ Convert(string FullPathFileName)
        {
            SimTrans.ISimFJ objSimFj = new SimTrans.SimFJ();
            SimTrans.ISimSetup cSetup = null;
            int lineNumber = 0;
            if (!Microsoft.VisualBasic.FileIO.FileSystem.FileExists(FullPathFileName)) return objSimFj;
            StreamReader reader = new StreamReader(FullPathFileName);
            string content = reader.ReadToEnd();
            reader.Close();
            string[] lines;
            string[] linevalues;
            bool fcopy;
            int stationID = 0;
            string StationCode = "";
            try
            {
                // Normalising breaks and splitting at CR leaves a leading newline on each later
                // line, which the Trim in the dispatch below removes.
                lines = content.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');
                for (int i = 0; i <= lines.Length - 1; i++)
                {
                    lineNumber = i + 1;
                    // Debug.WriteLine is compiled only into debug builds, so this trace is absent
                    // from release builds.
                    Debug.WriteLine(i + " ----->" + lines[i].Trim());
                    // Blank lines are skipped, so reading continues past them.
                    if (lines[i].Trim() == "") continue;
                    linevalues = lines[i].Split(',');
                    switch (linevalues[0].Trim())
                    {
                        case "CO":
                            ReadCO(linevalues[1].Trim());
                            break;
                        // In a station record, field 1 is the code, fields 2 to 4 are coordinates
                        // stored as Y, X and Z, and field 5 is the instrument height, converted by
                        // getLength. Each C line also adds the station to KnownPoints, so a
                        // repeated station gives duplicate points.
                        case "C":
                            if (cSetup != null) { objSimFj.Setups.Add(cSetup); cSetup = null; }
                            cSetup = new SimTrans.SimSetup();
                            stationID += 1;
                            Message?.Invoke("New Setup");
                            cSetup.Name = "Setup:" + stationID;
                            cSetup.StationCode = linevalues[1].Trim();
                            cSetup.InstrumentHeight_InMeters = getLength(linevalues[5].Trim());
                            SimTrans.SimPoint nsta = new SimTrans.SimPoint();
                            nsta.Y = Conversions.ToDouble(linevalues[2].Trim());
                            nsta.X = Conversions.ToDouble(linevalues[3].Trim());
                            nsta.Z = Conversions.ToDouble(linevalues[4].Trim());
                            nsta.Code = linevalues[1].Trim();
                            objSimFj.KnownPoints.Add(nsta);
                            break;
                        case "L":
                            // Only the station code is stored, and no setup is created.
                            StationCode = linevalues[1].Trim(); fcopy = true;
                            break;
                        // An E line before any C line leaves cSetup null, so the add throws and
                        // the catch reports the line.
                        case "E":
                            SimTrans.ISimMeasurement nmeas = new SimTrans.SimMeasurement();
                            nmeas.Code = linevalues[1].Trim();
                            // Each raw angle is divided by 6480 and the text of the quotient is
                            // passed to getRad. For example, a raw 6480 becomes "1", which in
                            // Grads gives π/200.
                            nmeas.HA_InRad = getRad(Conversions.ToString(Conversions.ToDouble(linevalues[2]) / 6480));
                            nmeas.VA_InRad = getRad(Conversions.ToString(Conversions.ToDouble(linevalues[3]) / 6480));
                            // Target height comes from field 4 and slope distance from field 6;
                            // field 5 is not read. No blank marker applies here, so each of these
                            // fields goes straight to the parser.
                            nmeas.TH_InMeters = getLength(linevalues[4]);
                            nmeas.SD_InMeters = getLength(linevalues[6]);
                            cSetup.Measurements.Add(nmeas);
                            nmeas = null;
                            break;
                        case "B":
                            SimTrans.SimPoint ntarget = new SimTrans.SimPoint();
                            ntarget.Y = Conversions.ToDouble(linevalues[2].Trim()); // Easting
                            ntarget.X = Conversions.ToDouble(linevalues[3].Trim()); // Northing
                            ntarget.Z = Conversions.ToDouble(linevalues[4].Trim()); // Elevation
                            ntarget.Code = linevalues[1].Trim();
                            objSimFj.KnownPoints.Add(ntarget);
                            break;
                    }
                }
            }
            catch (Exception)
            {
                // Reports the 1-based number of the failing line and keeps the setup open at that
                // moment.
                ErrorOccuredInFile?.Invoke("Error occured in Line: " + lineNumber);
                if (cSetup != null) { objSimFj.Setups.Add(cSetup); cSetup = null; }
                return objSimFj;
            }
            if (cSetup != null) { objSimFj.Setups.Add(cSetup); cSetup = null; }
            return objSimFj;
        }


        /// <summary>
        /// Parses in the current culture and scales to meters. For example, "10" in Yards gives
        /// 9.144.
        /// </summary>
        private double getLength(string str)
        {
            switch (mLengths)
            {
                case LenghtType.Meters: return Conversions.ToDouble(str);
                case LenghtType.Feet: return Conversions.ToDouble(str) * 0.3048;
                case LenghtType.Yards: return Conversions.ToDouble(str) * 0.9144;
                case LenghtType.USFeet: return Conversions.ToDouble(str) * 0.3048006096;
            }
            return 0;
        }

        /// <summary>
        /// Converts to radians in the current angle unit. For example, 3200 mils gives π.
        /// </summary>
        private double getRad(string str)
        {
            switch (mAngles)
            {
                case AngleType.Grads: return Conversions.ToDouble(str) * Math.PI / 200;
                case AngleType.Degrees:
                    double Deg, Min, Sec, DegreesDecimal;
                    double n1 = Conversions.ToDouble(str); // d.mmss
                    Deg = Math.Floor(n1);
                    if (Deg > n1) Deg -= 1;
                    n1 -= Deg;
                    // Rounding to 8 places keeps a product a hair below a whole minute from
                    // flooring one minute short. For example, 10.1520 gives 10 degrees, 15 minutes
                    // and 20 seconds, which is 10.255556 degrees.
                    n1 = Math.Round(n1 * 100, 8);
                    Min = Math.Floor(n1);
                    if (Min > n1) Min -= 1;
                    n1 -= Min;
                    n1 *= 100;
                    Sec = n1;
                    DegreesDecimal = Deg + (Min / 60) + (Sec / 3600);
                    return DegreesDecimal * Math.PI / 180;
                case AngleType.Mils: return Conversions.ToDouble(str) * Math.PI / 3200;
                case AngleType.Rads: return Conversions.ToDouble(str);
            }
            return 0;
        }
    }
}
