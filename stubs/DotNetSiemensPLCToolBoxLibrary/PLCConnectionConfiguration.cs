// Stand-in for DotNetSiemensPLCToolBoxLibrary (not served by the registry), written from the calls of
// 006 FieldbusDiagnostic: where the CPU is reached over ISO-on-TCP.
namespace DotNetSiemensPLCToolBoxLibrary.Communication
{
    public class PLCConnectionConfiguration
    {
        public string CpuIP { get; set; }
        public int Port { get; set; } = 102;
        public int CpuRack { get; set; }
        public int CpuSlot { get; set; } = 2;
    }
}
