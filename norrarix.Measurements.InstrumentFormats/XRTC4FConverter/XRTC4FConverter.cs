/*
 * Converts a comma-separated measurement file into setups by grouping every observation line under
 * its station code and instrument height. Convert first parses all lines into a dictionary keyed
 * by that pair, then turns each key into an ISimSetup, so setups exist only after the whole file
 * has parsed. Angles are read as gons and lengths as meters, with no unit setting.
 */
#region ================== Namespaces

using System;
using System.Linq;
using norrarix.Measurements.Plugin;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using norrarix.Measurements.SimTrans;
using norrarix.Measurements.InstrumentFormats.My;


#endregion

namespace norrarix.Measurements.InstrumentFormats
{
    public class XRTC4FConverter : ITotalStationPlugin
    {
        #region ================== Variables

        private IHost objHost;

        private string mName, msn;
        #endregion

        public XRTC4FConverter()
        {
        }

        #region ================== Events

        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;

        public event ITotalStationPlugin.MessageEventHandler Message;

        #endregion

        #region ================== Methods

        public string TotalStationName
        {
            get
            {
                return "Any";
            }
        }

        public string FormatName
        {
            get
            {
                return "XRTC 4 File Converter";
            }
        }

        public string Version
        {
            get
            {
                return "2.0";
            }
        }

        public string Author
        {
            get
            {
                return "Nordvale Soft";
            }
        }

        public System.Collections.Generic.List<string> FileExtensions
        {
            get
            {
                var lst = new System.Collections.Generic.List<string>();
                lst.Add("XRTC 4 Files (*.txm)|*.txm");
                lst.Add("All Files (*.*)|*.*");
                return lst;
            }
        }

        public string InstrumentName
        {
            get
            {
                return "XRTC 4 Measurement File";
            }
        }

        public void Initialize(IHost Host)
        {
            objHost = Host;
        }


        /// <summary>
        /// Returns an empty result for a missing file. It also returns an empty result when any
        /// line fails, because no setup is built until the loop has finished.
        /// </summary>
        public ISimFJ Convert(string FullPathFileName)
        {
            ISimFJ fjRes = new SimFJ();
            if (!My.MyProject.Computer.FileSystem.FileExists(FullPathFileName))
            {
                return fjRes;
            }
            else
            {
                var reader = new System.IO.StreamReader(FullPathFileName);
                var content = reader.ReadToEnd();
                reader.Close();
                // The normalisation leaves a leading newline on every line after the first, which
                // the Replace on vals[0] below removes.
                var lines = content.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r');
                string[] vals;

                var il = 0;

                string[] splited = new string[] { "," };

                var DctSetups = new System.Collections.Generic.Dictionary<string, System.Collections.Generic.List<ISimMeasurement>>();

                string tmpKey = "";

                try
                {
                    var loopTo = lines.Count() - 1;
                    for (il = 0; il <= loopTo; il++)
                    {
                        if (lines[il].Trim() == "")
                            continue;
                        // RemoveEmptyEntries drops empty fields, so a blank column shifts the
                        // later indices down. The fields used are 0 for the code, 1 for the
                        // station, 3 for the target height, 4 and 5 for the angles, 6 for the
                        // slope distance and 7 for the instrument height.
                        vals = lines[il].Split(splited, StringSplitOptions.RemoveEmptyEntries);
                        vals[0] = Strings.Replace(vals[0], "\n", "", 1, -1, CompareMethod.Binary);
                        // The key joins the upper-cased station code with the instrument height
                        // rounded to three decimals. For example, station st1 at 1.5 gives
                        // "ST1;1.500", so repeated setups on the same station and height merge
                        // into one.
                        tmpKey = vals[1].Trim().ToUpper() + ";" + Conversions.ToDouble(vals[7]).ToString("0.000");
                        if (!DctSetups.ContainsKey(tmpKey))
                            DctSetups.Add(tmpKey, new System.Collections.Generic.List<ISimMeasurement>());
                        // Converts gons to radians: 100 gons times π/200 gives π/2.
                        ISimMeasurement aMes = new SimMeasurement
                        {
                            Code = vals[0].Trim().ToUpper(),
                            Description = "",
                            HA_InRad = Conversions.ToDouble(vals[4]) * Math.PI / 200.0,
                            SD_InMeters = Conversions.ToDouble(vals[6]),
                            TH_InMeters = Conversions.ToDouble(vals[3]),
                            VA_InRad = Conversions.ToDouble(vals[5]) * Math.PI / 200.0
                        };

                        DctSetups[tmpKey].Add(aMes);
                        aMes = null;
                        vals = null;
                    }

                    lines = null;
                }
                catch (Exception ex)
                {
                    // Nothing parsed so far is returned, because fjRes still holds no setups at
                    // this point.
                    ErrorOccuredInFile?.Invoke("Error reading file");
                    return fjRes;
                }

                foreach (var item in DctSetups)
                {
                    // lines is reused to hold the two parts of the key, and the height text is
                    // parsed back, so "1.500" gives 1.5. No setup Name is set here.
                    lines = item.Key.Split(';');
                    ISimSetup aSetup = new SimSetup
                    {
                        StationCode = lines[0].Trim(),
                        InstrumentHeight_InMeters = Conversions.ToDouble(lines[1])
                    };
                    foreach (var sitem in item.Value)
                        aSetup.Measurements.Add(sitem);
                    fjRes.Setups.Add(aSetup);
                    aSetup = null;
                }


                return fjRes;
            }
        }

        #endregion
    }
}
