using SeldaRio.PLC.S7;
using Xunit;

namespace SeldaRio.PLC.Tests
{
    public class S7ConnectionTests : IClassFixture<PlcStandInFixture>
    {
        private readonly PlcStandInFixture _Plc;

        public S7ConnectionTests(PlcStandInFixture plc)
        {
            _Plc = plc;
        }

        private S7Connection Connect()
        {
            S7Connection connection = new S7Connection();
            connection.Settings.TCPSettings.Address = "127.0.0.1:" + _Plc.Port;
            connection.Settings.CpuRack = 0;
            connection.Settings.CpuSlot = 2;
            connection.Connect();
            return connection;
        }

        [Fact]
        public void WrittenValuesAreReadBack()
        {
            S7Connection writer = Connect();
            writer.WriteValue(new S7Value("X1", "DB25.Real304") { Value = 12.5f });
            writer.WriteValue(new S7Value("AcousticAlarm", "DB2.DBX28.1") { Value = true });
            writer.Disconnect();

            S7Connection reader = Connect();
            S7Value point = new S7Value("X1", "DB25.Real304");
            S7Value alarm = new S7Value("AcousticAlarm", "DB2.DBX28.1");
            S7Value neighbour = new S7Value("Other", "DB2.DBX28.0");
            reader.LoadValueList(new S7ValueList { point, alarm, neighbour });
            reader.Disconnect();

            Assert.Equal(12.5f, point.Value);
            Assert.Equal(true, alarm.Value);
            Assert.Equal(false, neighbour.Value);
        }

        [Fact]
        public void ReadingPastTheEndOfADataBlockFails()
        {
            S7Connection connection = Connect();
            Assert.Throws<S7Exception>(() => connection.LoadValue(new S7Value("Beyond", "DB25.Real1298")));
            connection.Disconnect();
        }
    }
}
