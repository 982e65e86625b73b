namespace norrarix.Measurements.SimTrans
{
    /// <summary>
    /// An interface is for a simulated point in space.
    /// </summary>
    public interface ISimPoint
    {
        /// <summary>
        /// Code, name of the point
        /// </summary>
        string Code { get; set; }

        /// <summary>
        /// X-coordinate of the point
        /// </summary>
        double X { get; set; }

        /// <summary>
        /// Y-coordinate of the point
        /// </summary>
        double Y { get; set; }

        /// <summary>
        /// Z-coordinate of the point
        /// </summary>
        double Z { get; set; }

        /// <summary>
        /// Description of the point. For example, 'Mast', 'IP', etc.
        /// </summary>
        string Description { get; set; }
    }
}
