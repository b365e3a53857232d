using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Velvibex.GaldaTia.Mds;
using Xunit;
using Mrs = Velvibex.GaldaTia.Ms.Common;

namespace VelvibexGaldaTiaMds.Tests
{
    /// <summary>
    /// Archives written by the recorder (035's core) are read back by the display's archive readers (033), per
    /// pixel column, through the ring buffer's pointer and across the parts of a split archive.
    /// </summary>
    public class ArchiveTests : IDisposable
    {
        readonly string dir = Path.Combine(Path.GetTempPath(), "MdsTest" + Guid.NewGuid().ToString("N"));

        public ArchiveTests() { Directory.CreateDirectory(dir); }
        public void Dispose() { Directory.Delete(dir, true); }

        static List<Data> Read(string uri, StorageMode mode, DateTime from, DateTime to)
        {
            var values = new List<Data>();
            using (var hdp = new HistoricalDataProvider(uri, mode, new SortedList<short, int> { { 0, 0 } }))
            {
                hdp.ValueAdded += (s, e) => values.Add(e.Data);
                hdp.GetHistoricalData(from, to, true, true, true, 2000);
            }
            // a bucket with one point gives that point as entry, min and max
            return values.GroupBy(d => d.timeStamp).Select(g => g.First()).ToList();
        }

        [Fact]
        public void RingBufferKeepsTheNewestRecordsOldestFirst()
        {
            var mrs = new Mrs.MeasurementRecordingSystem(dir, null, true);
            var ring = mrs.CreateRingBuffer("ring", "", Path.Combine(dir, "ring.gdf"), TimeSpan.FromSeconds(1), Mrs.GdfArchive.HeaderLength + 50 * 19);
            var variable = mrs.AddVariable(ring, "Plant:Temp", typeof(double));
            var start = DateTime.UtcNow.AddMinutes(-10);
            ring.Open();
            for (int i = 0; i < 80; i++)
                ring.Write(variable, i * 1.5, start.AddSeconds(i), Mrs.VariableFlags.None);
            ring.Close();

            var values = Read(Path.Combine(dir, "ring.gdf"), StorageMode.RingBuffer, start.ToLocalTime().AddSeconds(-5), start.ToLocalTime().AddSeconds(100));

            Assert.Equal(Enumerable.Range(30, 50).Select(i => i * 1.5), values.Select(d => d.value));
            Assert.Equal(start.AddSeconds(30).ToLocalTime(), values[0].timeStamp);
        }

        [Fact]
        public void SplitArchiveIsReadAcrossItsParts()
        {
            var mrs = new Mrs.MeasurementRecordingSystem(dir, null, true);
            var split = mrs.CreateSplitArchive("split", "", Path.Combine(dir, "split.gdf"), TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(10));
            var variable = mrs.AddVariable(split, "Plant:Level", typeof(int));
            var start = DateTime.UtcNow.AddMinutes(-10);
            split.Open();
            for (int i = 0; i < 35; i++)
                split.Write(variable, i, start.AddSeconds(i), Mrs.VariableFlags.None);
            split.Close();
            Assert.Equal(4, Directory.GetFiles(dir, "split*.gdf").Length);

            var values = Read(Path.Combine(dir, "split.gdf"), StorageMode.SplitArchive, start.ToLocalTime().AddSeconds(-5), start.ToLocalTime().AddSeconds(60));

            Assert.Equal(Enumerable.Range(0, 35).Select(i => (double)i), values.Select(d => d.value));
        }
    }
}
