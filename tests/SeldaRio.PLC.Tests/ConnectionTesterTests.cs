using System.Diagnostics;
using Xunit;

namespace SeldaRio.PLC.Tests
{
    /// <summary>027: ConnectionTester /S7="address" /Rack=0 /Slot=2 and its exit codes.</summary>
    public class ConnectionTesterTests : IClassFixture<PlcStandInFixture>
    {
        private readonly PlcStandInFixture _Plc;

        public ConnectionTesterTests(PlcStandInFixture plc)
        {
            _Plc = plc;
        }

        private static int Run(string arguments, out string output)
        {
            Process process = PlcStandInFixture.StartProgram("ConnectionTester.exe", arguments);
            output = process.StandardOutput.ReadToEnd();
            process.WaitForExit(60000);
            return process.ExitCode;
        }

        [Fact]
        public void ReportsAConnectionToThePlc()
        {
            string output;
            Assert.Equal(0, Run("/S7=\"127.0.0.1:" + _Plc.Port + "\" /Rack=0 /Slot=2", out output));
            Assert.Contains("Successfully connected to PLC", output);
        }

        [Fact]
        public void ReportsAFailureWhereNothingListens()
        {
            string output;
            // Environment.Exit(-1) ends the process with 255.
            Assert.Equal(255, Run("/S7=\"127.0.0.1:" + PlcStandInFixture.FreePort() + "\" /Rack=0 /Slot=2", out output));
            Assert.Contains("Failed to connect to PLC", output);
        }

        [Fact]
        public void ReportsAMissingArgument()
        {
            string output;
            Assert.Equal(1, Run("/Rack=0 /Slot=2", out output));
            Assert.Contains("Missing Command line argument", output);
        }
    }
}
