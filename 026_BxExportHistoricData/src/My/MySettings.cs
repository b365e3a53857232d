namespace BxExportHistoricData.My
{
    // The generated part of MySettings that the settings designer file leaves out: its shared instance.
    internal sealed partial class MySettings
    {
        private static readonly MySettings defaultInstance = (MySettings)Synchronized(new MySettings());

        public static MySettings Default
        {
            get { return defaultInstance; }
        }
    }
}
