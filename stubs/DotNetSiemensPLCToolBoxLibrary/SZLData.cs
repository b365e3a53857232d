// Stand-in for DotNetSiemensPLCToolBoxLibrary (not served by the registry), written from the calls of
// 006 FieldbusDiagnostic: the records of a system status list (SZL) as read from the CPU.
namespace DotNetSiemensPLCToolBoxLibrary.Communication.S7_xxx
{
    public class SZLData
    {
        public SZLDataset[] SZLDaten { get; set; }
    }

    public abstract class SZLDataset
    {
    }

    /// <summary>A record kept as its raw bytes.</summary>
    public class DefaultSZLDataset : SZLDataset
    {
        public DefaultSZLDataset(byte[] bytes)
        {
            Bytes = bytes;
        }

        public byte[] Bytes { get; private set; }
    }

    /// <summary>A CPU LED record (lists 0x0074, 0x0174...): LED id, on, blinking.</summary>
    public class xy74Dataset : SZLDataset
    {
        public xy74Dataset(byte[] bytes)
        {
            led_kennung = (ushort)((bytes[0] << 8) | bytes[1]);
            led_on = bytes[2];
            led_blink = bytes[3];
        }

        public ushort led_kennung { get; private set; }
        public byte led_on { get; private set; }
        public byte led_blink { get; private set; }
    }
}
