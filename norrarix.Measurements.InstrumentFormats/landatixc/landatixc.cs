using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using norrarix.Measurements.Plugin;
using norrarix.Measurements.SimTrans;
using Microsoft.VisualBasic.CompilerServices;

namespace norrarix.Measurements.InstrumentFormats
{
    public class landatixc : ITotalStationPlugin
    {
        private IHost objHost;
        private string mName;
        private string msn;

        public landatixc()
        {
        }

        public event ITotalStationPlugin.ErrorOccuredInFileEventHandler ErrorOccuredInFile;
        public event ITotalStationPlugin.MessageEventHandler Message;

        public string Author
        {
            get
            {
                return "Contoso Geomatics";
            }
        }

        public string FormatName
        {
            get
            {
                return "JOY Format";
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
                return "1.0.0";
            }
        }

        public List<string> FileExtensions
        {
            get
            {
                var list = new List<string>();
                list.Add("Ειδικού τύπου (*.txt)|*.txt");
                list.Add("All Files (*.*)|*.*");
                return list;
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
            ISimFJ foolish = new SimFJ();
            if (!My.MyProject.Computer.FileSystem.FileExists(FullPathFileName)) return foolish;
            string text = My.MyProject.Computer.FileSystem.ReadAllText(FullPathFileName);
            List<string> list = text.Replace("\r\n", "\n").Replace("\n", "\r\n").Split('\r').ToList();
            ISimSetup simSetup = null;
            var num = 0;
            var flag3 = false;
            try
            {
                foreach (string value in list)
                {
                    num = checked(num + 1);
                    string text2 = value.Replace("\n", "");
                    string[] array = text2.Split(',');
                    if (array.Count() == 2)
                        if (!flag3)
                        {
                            if (!(simSetup is null))
                            {
                                if (simSetup.Measurements.Count > 0) foolish.Setups.Add(simSetup);
                                simSetup = null;
                            }

                            string text4 = array[0].Trim();
                            text4 = CutTrailingZeros(text4).Trim();
                            simSetup = new SimSetup
                            {
                                StationCode = text4
                            };
                            simSetup.InstrumentHeight_InMeters = Conversions.ToDouble(array[1].Trim());
                            flag3 = true;
                        }
                        else
                        {
                            flag3 = false;
                            continue;
                        }

                    if (array.Count() == 5)
                    {
                        var simMeasurement = new SimMeasurement();
                        simMeasurement.Code = CutTrailingZeros(array[0].Trim());
                        simMeasurement.HA_InRad = getRad(CutTrailingZeros(array[1]).Trim());
                        simMeasurement.VA_InRad = getRad(CutTrailingZeros(array[2]).Trim());
                        simMeasurement.SD_InMeters = Conversions.ToDouble(CutTrailingZeros(array[3].Trim()));
                        simMeasurement.TH_InMeters = Conversions.ToDouble(CutTrailingZeros(array[4].Trim()));
                        simSetup.Measurements.Add(simMeasurement);
                        simMeasurement = null;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ITotalStationPlugin.ErrorOccuredInFileEventHandler errorOccuredInFileEvent =
                    ErrorOccuredInFile;
                errorOccuredInFileEvent?.Invoke("Error in line: " + num);
                ProjectData.ClearProjectError();
            }

            if (!(simSetup is null))
            {
                if (simSetup.Measurements.Count > 0) foolish.Setups.Add(simSetup);
                simSetup = null;
            }

            return foolish;
        }

        private double getRad(string str)
        {
            return Conversions.ToDouble(str) * 3.1415926535897931d / 200.0;
        }

        public string CutTrailingZeros(string s)
        {
            while (s.Length > 1 && Operators.CompareString(s.Substring(0, 1), "0", false) == 0) s = s.Substring(1);
            return s;
        }
    }
}
