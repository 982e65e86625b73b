using System.Collections.Generic;

namespace norrarix.Measurements.SimTrans
{
    /// <summary>
    /// A measurement data class.
    /// A list of ISimSetup can be added to it to perform a simulated measurement.
    /// A list of known points (ISimPoint) can be added to it to approximate measured
    /// points.
    /// </summary>
    public interface ISimFJ
    {
        List<ISimSetup> Setups { get; }

        List<ISimPoint> KnownPoints { get; }
    }
}
