namespace norrarix.Measurements.SimTrans
{
    /// <summary>
    /// An interface to store a simulated ordinairy total station measurement data.
    /// </summary>
    public interface ISimMeasurement
    {

        /// <summary>
        /// Identifying code for the point
        /// </summary>
        string Code { get; set; }

        /// <summary>
        /// Description of the point
        /// </summary>
        string Description { get; set; }

        /// <summary>
        /// Horizontal angle, in radians.
        /// </summary>
        double HA_InRad { get; set; }

        /// <summary>
        /// Zenith angle or
        /// Vertical circle angle, in radians.
        /// </summary>
        double VA_InRad { get; set; }

        /// <summary>
        /// Slope distance, in meters.
        /// </summary>
        double SD_InMeters { get; set; }

        /// <summary>
        /// Height of the rod target. 
        /// </summary>
        double TH_InMeters { get; set; }
    }
}
