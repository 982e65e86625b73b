namespace norrarix.Measurements.InstrumentFormats.My
{
    /// <summary>
    /// The My.Computer object of the Visual Basic runtime, for the C# converters.
    /// </summary>
    internal static class MyProject
    {
        private static Microsoft.VisualBasic.Devices.Computer mComputer;

        internal static Microsoft.VisualBasic.Devices.Computer Computer
        {
            get { return mComputer ?? (mComputer = new Microsoft.VisualBasic.Devices.Computer()); }
        }
    }
}
