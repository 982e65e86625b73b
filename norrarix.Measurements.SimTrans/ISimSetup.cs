using System.Collections.Generic;

namespace norrarix.Measurements.SimTrans
{
    /// <summary>
    /// An interface to describe a measurement setup.
    /// </summary>
    public interface ISimSetup
    {
        /// <summary>
        /// Name of the setup.
        /// </summary>
        string Name { get; set; }

        /// <summary>
        /// List of simulated measurements.
        /// </summary>
        List<ISimMeasurement> Measurements { get; set; }

        /// <summary>
        /// Height of the instrument, in meters.
        /// </summary>
        double InstrumentHeight_InMeters { get; set; }

        /// <summary>
        /// Station code
        /// </summary>
        string StationCode { get; set; }
    }
}
