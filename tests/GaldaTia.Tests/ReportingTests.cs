using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Threading;
using Velvibex.GaldaTia.GpClientIntf;
using Xunit;

namespace GaldaTia.Tests
{
    public class ReportingTests : IClassFixture<RuntimeFixture>, IDisposable
    {
        private const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;
        private readonly ApplicationIntf gp = new ApplicationIntf();
        private readonly ApplicationIntf plc = new ApplicationIntf();
        private readonly Reporting reporting;

        public ReportingTests(RuntimeFixture runtime)
        {
            gp.ConnectToGp("");
            plc.ConnectToGp("");
            reporting = NewReporting(gp);
        }

        public void Dispose()
        {
            gp.DisconnectFromGp();
            plc.DisconnectFromGp();
        }

        /// <summary>
        /// What Reporting's constructor sets up, apart from its OLE DB connection: Mono does not implement OLE DB
        /// (OleDbConnection's constructor throws), so the constructor cannot finish there.
        /// </summary>
        private static Reporting NewReporting(ApplicationIntf gp)
        {
            var r = (Reporting)FormatterServices.GetUninitializedObject(typeof(Reporting));
            typeof(Reporting).GetField("gp", Any).SetValue(r, gp);
            typeof(Reporting).GetField("staticGp", Any).SetValue(null, gp);
            typeof(Reporting).GetField("plcs", Any).SetValue(null, new Dictionary<uint, int>());
            typeof(Reporting).GetField("messageQueue", Any).SetValue(null, new Reporting.MessageQueue());
            typeof(Reporting).GetField("bufferFilePath", Any).SetValue(r, gp.ConfigPath + "eBuffer.xml");
            r.configFile = "MsgArray.xml";
            r.configSchema = "MsgArray.xsd";
            return r;
        }

        private static Reporting.MessageQueue Queue
        {
            get { return (Reporting.MessageQueue)typeof(Reporting).GetField("messageQueue", Any).GetValue(null); }
        }

        private static List<string> Records()
        {
            lock (Queue) return Queue.Cast<Reporting.Message>().Select(m => m.algrp + " " + m.operand + " " + m.action).ToList();
        }

        private static List<string> WaitForRecords(int count)
        {
            for (int i = 0; i < 100 && Records().Count < count; i++) Thread.Sleep(50);
            return Records();
        }

        private void Watch()
        {
            // Both variables start at 0 (the runtime keeps what a test before wrote), taken by the runtime before the
            // module registers them: a connection's requests are answered in order.
            plc.GetItemByNameGp("Msg", "Door").Value = 0;
            plc.GetItemByNameGp("Msg", "Faults").Value = 0;
            plc.VariableExists("Msg", "Faults");
            reporting.AskForGpVariables(reporting.GetConfigRows(gp.ConfigPath + reporting.configFile));
            // The first value of each variable arrives once it is registered; the changes below come after it.
            gp.VariableExists("Msg", "Door");
        }

        [Fact]
        public void ChangedBitsQueueArriveAndLeaveMessages()
        {
            Watch();
            plc.GetItemByNameGp("Msg", "Door").Value = 1;
            plc.GetItemByNameGp("Msg", "Faults").Value = 5;
            WaitForRecords(4);
            plc.GetItemByNameGp("Msg", "Door").Value = 0;
            var records = WaitForRecords(5);

            Assert.Equal(new[] { "1  F", "1 E   12.3 K", "1     1000 K", "1     1002 K", "1 E   12.3 G" }, records);
        }

        [Fact]
        public void WordBitsAreNumberedInTheCountTypesGroups()
        {
            // COUNTTYPE 1: groups of 8 bits, 10 numbers apart, so bit 8 of Faults is message 1010.
            File.WriteAllText(gp.ConfigPath + "MsgArray8.xml", File.ReadAllText(gp.ConfigPath + "MsgArray.xml").Replace("<COUNTTYPE>2</COUNTTYPE>", "<COUNTTYPE>1</COUNTTYPE>"));
            reporting.configFile = "MsgArray8.xml";
            Watch();
            plc.GetItemByNameGp("Msg", "Faults").Value = 256;

            Assert.Equal(new[] { "1  F", "1     1010 K" }, WaitForRecords(2));
        }

        [Fact]
        public void UnsentMessagesAreBufferedAndReadBack()
        {
            Watch();
            plc.GetItemByNameGp("Msg", "Door").Value = 1;
            WaitForRecords(2);

            typeof(Reporting).GetMethod("WriteMessageBuffer", Any).Invoke(reporting, null);
            var again = NewReporting(gp);
            typeof(Reporting).GetMethod("ReadMessageBuffer", Any).Invoke(again, null);

            Assert.True(File.Exists(gp.ConfigPath + "eBuffer.xml"));
            Assert.Equal(new[] { "1  F", "1 E   12.3 K" }, Records());
        }
    }
}
