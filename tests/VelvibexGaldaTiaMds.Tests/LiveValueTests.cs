/*
 * Checks the live path and the recording path against the fixture's runtime process. Values come
 * from the project's starting values and from writes through a second connection.
 * CurrentDataProvider reports values through NewValue once started and reads through the static
 * CurrentInstance, which each provider test sets to its display connection first. The provider
 * tests wait on an AutoResetEvent in bounded loops. The recorder test writes with fixed pauses and
 * reads the archive back through HistoricalDataProvider.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Steema.TeeChart;
using Velvibex.GaldaTia.Mds;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Types;
using Xunit;

namespace VelvibexGaldaTiaMds.Tests
{
    /// <summary>A variable changed in the runtime reaches the chart's live data, through its preprocessing formula.</summary>
    public class LiveValueTests : IClassFixture<RuntimeFixture>
    {
        readonly RuntimeFixture runtime;
        public LiveValueTests(RuntimeFixture runtime) { this.runtime = runtime; }

        [Fact]
        public void ChangedVariableArrivesPreprocessed()
        {
            // Two connections: the provider reads through the display one, and the test writes
            // through the separate writer.
            var display = runtime.Connect("MeasurementView");
            var writer = runtime.Connect("Writer");
            GaldaTiaInterface.CurrentInstance = display;
            // The last argument is the preprocessing formula x * 10. The project's starting 1.5
            // thus arrives as 15.0, and the written 4.25 as 42.5.
            var info = new VariableInfo(Guid.NewGuid(), Guid.NewGuid(), "Temp", "Plant:Temp", 0, "°C", null, null, null,
                typeof(double), SampleMode.Asynchronous, TimeSpan.FromSeconds(1), "x * 10") { Record = true, SeriesIndex = 0 };
            var values = new List<object>();
            var arrived = new AutoResetEvent(false);
            using (var provider = new CurrentDataProvider(new TChart(), new List<VariableInfo> { info }))
            {
                // Each value is added under the lock and then signals the event that the waits
                // below use.
                provider.NewValue += (s, e) => { lock (values) values.Add(e.Value); arrived.Set(); };
                provider.Start();
                // Only one value has to arrive within 5 s before writing; 15.0 must be among the
                // collected values by the end.
                Assert.True(arrived.WaitOne(5000));
                var item = writer.GetItemByNameGp("Plant", "Temp");
                item.Mode = ItemMode.Write;
                item.Value = 4.25;
                // Waits in 100 ms steps, at most 50 times, for 42.5; the asserts after
                // disconnecting decide the outcome.
                for (int i = 0; i < 50 && !values.Contains(42.5); i++) arrived.WaitOne(100);
            }
            display.DisconnectFromGp();
            writer.DisconnectFromGp();
            Assert.Contains(15.0, values);
            Assert.Contains(42.5, values);
        }

        [Fact]
        public void SamplingGoesOnWhenStartedRightAfterAStop()
        {
            var display = runtime.Connect("MeasurementView");
            GaldaTiaInterface.CurrentInstance = display;
            var info = new VariableInfo(Guid.NewGuid(), Guid.NewGuid(), "Temp", "Plant:Temp", 0, "°C", null, null, null,
                typeof(double), SampleMode.Synchronous, TimeSpan.FromMilliseconds(200), null) { Record = true, SeriesIndex = 0 };
            int count = 0, before;
            var arrived = new AutoResetEvent(false);
            using (var provider = new CurrentDataProvider(new TChart(), new List<VariableInfo> { info }))
            {
                provider.NewValue += (s, e) => { Interlocked.Increment(ref count); arrived.Set(); };
                provider.Start();
                Assert.True(arrived.WaitOne(5000));
                provider.Stop();
                // The count right after Stop is the baseline. Needing three more values after the
                // restart tells continued sampling from a single late value.
                before = Volatile.Read(ref count);
                provider.Start();
                // a pass already running may add one value; sampling that goes on adds one every 200 ms
                for (int i = 0; i < 100 && Volatile.Read(ref count) < before + 3; i++) arrived.WaitOne(100);
            }
            display.DisconnectFromGp();
            Assert.True(count >= before + 3);
        }

        [Fact]
        public void RecorderWritesTheVariablesChangesIntoItsArchive()
        {
            var recorder = runtime.Connect("Measurements");
            var writer = runtime.Connect("Writer");
            string folder = System.IO.Path.Combine(runtime.Folder, "rec");
            System.IO.Directory.CreateDirectory(folder);
            // Here the recording system gets a live connection and false, unlike the editor tests.
            var mrs = new Velvibex.GaldaTia.Ms.Common.MeasurementRecordingSystem(folder, recorder, false);
            // 1 << 21 gives an archive size of 2,097,152 bytes.
            var ring = mrs.CreateRingBuffer("Archive", "", System.IO.Path.Combine(folder, "Archive.gdf"), TimeSpan.FromSeconds(1), 1 << 21);
            mrs.AddVariable(ring, "Plant:Level", typeof(int));
            // The read window starts a second before recording, so the starting value is included.
            var from = DateTime.Now.AddSeconds(-1);
            mrs.StartRecording();
            var item = writer.GetItemByNameGp("Plant", "Level");
            item.Mode = ItemMode.Write;
            foreach (int v in new[] { 7, 8, 9 })
            {
                item.Value = v;
                // A 300 ms pause after each write gives each change time to be recorded.
                Thread.Sleep(300);
            }
            mrs.StopRecording();
            recorder.DisconnectFromGp();
            writer.DisconnectFromGp();

            var recorded = new List<double>();
            // The archive file is read directly as a ring buffer, with a single mapping entry of 0
            // to 0.
            using (var hdp = new HistoricalDataProvider(System.IO.Path.Combine(folder, "Archive.gdf"), StorageMode.RingBuffer, new SortedList<short, int> { { 0, 0 } }))
            {
                hdp.ValueAdded += (s, e) => recorded.Add(e.Data.value);
                hdp.GetHistoricalData(from, DateTime.Now.AddSeconds(1), true, true, true, 1000);
            }
            // Distinct folds repeated samples. What remains is the project's starting 2, followed
            // by the written 7, 8 and 9 in order.
            Assert.Equal(new double[] { 2, 7, 8, 9 }, recorded.Distinct());
        }
    }
}
