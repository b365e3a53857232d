using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using SeldaRio.BatchXpert.PLC.ControlModules;
using SeldaRio.PLC.S7;
using Xunit;

namespace SeldaRio.BatchXpert.PLC.Tests
{
    /// <summary>
    /// Units and control modules read from the PLC stand-in (S7Plc.exe, started on a free loopback port with a seed
    /// that holds unit 2, actuator 3 and polygon table 1 in the layout of ControlModules/CMBase.cs).
    /// </summary>
    public sealed class PlcTests : IDisposable
    {
        private readonly Process _Plc;
        private readonly string _Seed = Path.GetTempFileName();
        private readonly int _Port;

        public PlcTests()
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            _Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            File.WriteAllLines(_Seed, new[]
            {
                "CPU 0 3",
                // unit 2: alarm coming, Run, program 5, step 2, phase 7
                "DB 26 64", "DATA 26 32 00 00 00 01 01 00 00 05 00 02 00 07",
                // actuator 3: simulated, On and Auto, 1500 switchings, 7200 s
                "DB 16 64", "DATA 16 48 00 00 04 00 05 00 00 00 00 00 05 DC 00 00 1C 20",
                // polygon table 1: (0,0), (10,20)
                "DB 25 300", "DATA 25 104 00 00 00 00 00 00 00 00 41 20 00 00 41 A0 00 00"
            });
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "S7Plc.exe");
            string arguments = _Port + " \"" + _Seed + "\"";
            bool mono = Type.GetType("Mono.Runtime") != null;
            _Plc = Process.Start(new ProcessStartInfo(mono ? "mono" : exe, mono ? "\"" + exe + "\" " + arguments : arguments) { UseShellExecute = false, RedirectStandardOutput = true });
            _Plc.StandardOutput.ReadLine();
        }

        private BxPlcConnection Connection()
        {
            return new BxPlcConnection { PLCNo = 1, IPAdress = "127.0.0.1:" + _Port, Rack = 0, CpuSlot = 3 };
        }

        [Fact]
        public void UnitReportsItsStateAndItsChanges()
        {
            Unit.BxUnit unit = new Unit.BxUnit(Connection(), 2);
            unit.RefreshUnitState();
            Assert.True(unit.UnitState.Run);
            Assert.False(unit.UnitState.Hold);
            Assert.True(unit.UnitState.GeneralAlarm);
            Assert.Equal(5, unit.UnitState.ProgNo);
            Assert.Equal(2, unit.UnitState.StepNo);

            List<string> changes = new List<string>();
            unit.UnitStateChanged += (sender, e) => { lock (changes) changes.Add(e.PropertyName + "=" + unit.UnitState.StepNo); };
            unit.BeginCyclicUnitStatusRefresh();
            WaitFor(() => changes.Contains("StepNo=2"));
            S7Connection plc = new S7Connection();
            plc.Settings.TCPSettings.Address = "127.0.0.1:" + _Port;
            plc.Settings.CpuSlot = 3;
            plc.Connect();
            plc.WriteValue(new S7Value("StepNo", "DB26.Int40") { Value = (short)3 });
            plc.Disconnect();
            WaitFor(() => changes.Contains("StepNo=3"));
        }

        [Fact]
        public void ReaderReadsTheModulesTags()
        {
            BxAct act = new BxAct(3, 1);
            BxPolygon polygon = new BxPolygon(1, 1);
            CMReader reader = new CMReader(Connection());
            List<string> loaded = new List<string>();
            reader.ModuleLoaded += (sender, e) => loaded.Add(e.ModuleNo + "/" + e.ModuleCount);

            reader.ReadModules(new List<CMBase> { act, polygon });

            Assert.Equal(new[] { "1/2", "2/2" }, loaded);
            Assert.True(act.Sim);
            Assert.False(act.GAl);
            Assert.Equal(true, act.Tags["On"].Value);
            Assert.Equal(false, act.Tags["Off"].Value);
            Assert.Equal(1500, act.Tags["SwCntVal"].Value);
            Assert.Equal(7200, act.Tags["RunTimeVal"].Value);
            Assert.Equal(CMTag.EnumTagType.ParameterTag, act.Tags["RunTimeVal"].TagType);
            Assert.Equal(10f, polygon.Tags["X2"].Value);
            Assert.Equal(20f, polygon.Tags["Y2"].Value);
            Assert.NotEqual(DateTime.MinValue, polygon.LastOnlineUpdate);
        }

        private static void WaitFor(Func<bool> condition)
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (!condition())
            {
                Assert.True(watch.Elapsed < TimeSpan.FromSeconds(15), "timed out");
                Thread.Sleep(100);
            }
        }

        public void Dispose()
        {
            if (!_Plc.HasExited) _Plc.Kill();
            _Plc.WaitForExit(5000);
            File.Delete(_Seed);
        }
    }
}
