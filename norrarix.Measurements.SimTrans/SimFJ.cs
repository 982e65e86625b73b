/*
 * Concrete storage classes for the simulation interfaces: a SimFJ holds setups and known points,
 * each SimSetup holds its SimMeasurement entries, and SimPoint stores one coordinate. Every
 * property simply reads or writes a backing field, with no validation or unit conversion, so
 * values keep the units named by the interfaces. Unset strings stay null and unset numbers stay
 * zero.
 */
using System.Collections.Generic;

namespace norrarix.Measurements.SimTrans
{
    public class SimFJ : ISimFJ
    {
        private List<ISimSetup> mSetUps;
        private List<ISimPoint> mKnownPoints;

        public SimFJ()
        {
            mSetUps = new List<ISimSetup>();
            mKnownPoints = new List<ISimPoint>();
        }

        /// <summary>
        /// Get-only: each call returns the same list created in the constructor, so callers add
        /// setups by changing that list, and it cannot be replaced or set to null.
        /// </summary>
        public List<ISimSetup> Setups => mSetUps;
        public List<ISimPoint> KnownPoints => mKnownPoints;
    }

    public class SimMeasurement : ISimMeasurement
    {
        private string mCode;
        private string mDes;
        private double mHA;
        private double mVA;
        private double mSD;
        private double mTH;

        /// <summary>
        /// Leaves every field at its default, so code and description are null and the angles,
        /// distance and target height are zero.
        /// </summary>
        public SimMeasurement()
        {
        }

        public string Code
        {
            get { return mCode; }
            set { mCode = value; }
        }

        public string Description
        {
            get { return mDes; }
            set { mDes = value; }
        }

        public double HA_InRad
        {
            get { return mHA; }
            set { mHA = value; }
        }

        public double VA_InRad
        {
            get { return mVA; }
            set { mVA = value; }
        }

        public double SD_InMeters
        {
            get { return mSD; }
            set { mSD = value; }
        }

        public double TH_InMeters
        {
            get { return mTH; }
            set { mTH = value; }
        }

    }

    public class SimPoint : ISimPoint
    {
        private string mCode;
        private double mX;
        private double mY;
        private double mZ;
        private string mDes;

        /// <summary>
        /// Coordinates start at zero and code and description at null until set.
        /// </summary>
        public SimPoint()
        {
        }

        public string Code
        {
            get { return mCode; }
            set { mCode = value; }
        }

        public double X
        {
            get { return mX; }
            set { mX = value; }
        }

        public double Y
        {
            get { return mY; }
            set { mY = value; }
        }

        public double Z
        {
            get { return mZ; }
            set { mZ = value; }
        }

        public string Description
        {
            get { return mDes; }
            set { mDes = value; }
        }

    }

    public class SimSetup : ISimSetup
    {
        private string mName;
        private List<ISimMeasurement> mList;
        private double mInstrumentHeight;
        private string mStation;

        /// <summary>
        /// Starts with an empty list so measurements can be added right away.
        /// </summary>
        public SimSetup() => mList = new List<ISimMeasurement>();

        public string Name
        {
            get { return mName; }
            set { mName = value; }
        }

        /// <summary>
        /// Unlike the SimFJ lists, this one has a setter that stores the given reference as it is,
        /// so anyone holding the old list no longer sees changes made through this setup.
        /// </summary>
        public List<ISimMeasurement> Measurements
        {
            get { return mList; }
            set { mList = value; }
        }

        public double InstrumentHeight_InMeters
        {
            get { return mInstrumentHeight; }
            set { mInstrumentHeight = value; }
        }

        public string StationCode
        {
            get { return mStation; }
            set { mStation = value; }
        }

    }
}
