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

        /// <summary>a ring buffer of 50 records, ring.gdf, with count values of one variable a second apart; gives the first one's time</summary>
        DateTime WriteRingBuffer(int count, Func<int, object> value)
        {
            var mrs = new Mrs.MeasurementRecordingSystem(dir, null, true);
            var ring = mrs.CreateRingBuffer("ring", "", Path.Combine(dir, "ring.gdf"), TimeSpan.FromSeconds(1), Mrs.GdfArchive.HeaderLength + 50 * 19);
            var variable = mrs.AddVariable(ring, "Plant:Temp", typeof(double));
            var start = DateTime.UtcNow.AddMinutes(-10);
            ring.Open();
            for (int i = 0; i < count; i++)
                ring.Write(variable, value(i), start.AddSeconds(i), Mrs.VariableFlags.None);
            ring.Close();
            return start;
        }

        /// <summary>a split archive, split.gdf, with a part per 10 s and the values 0 to count - 1 a second apart; gives the first one's time</summary>
        DateTime WriteSplitArchive(int count)
        {
            var mrs = new Mrs.MeasurementRecordingSystem(dir, null, true);
            var split = mrs.CreateSplitArchive("split", "", Path.Combine(dir, "split.gdf"), TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(10));
            var variable = mrs.AddVariable(split, "Plant:Level", typeof(int));
            var start = DateTime.UtcNow.AddMinutes(-10);
            split.Open();
            for (int i = 0; i < count; i++)
                split.Write(variable, i, start.AddSeconds(i), Mrs.VariableFlags.None);
            split.Close();
            return start;
        }

        [Fact]
        public void RingBufferKeepsTheNewestRecordsOldestFirst()
        {
            var start = WriteRingBuffer(80, i => i * 1.5);

            var values = Read(Path.Combine(dir, "ring.gdf"), StorageMode.RingBuffer, start.ToLocalTime().AddSeconds(-5), start.ToLocalTime().AddSeconds(100));

            Assert.Equal(Enumerable.Range(30, 50).Select(i => i * 1.5), values.Select(d => d.value));
            Assert.Equal(start.AddSeconds(30).ToLocalTime(), values[0].timeStamp);
        }

        [Fact]
        public void SplitArchiveIsReadAcrossItsParts()
        {
            var start = WriteSplitArchive(35);
            Assert.Equal(4, Directory.GetFiles(dir, "split*.gdf").Length);

            var values = Read(Path.Combine(dir, "split.gdf"), StorageMode.SplitArchive, start.ToLocalTime().AddSeconds(-5), start.ToLocalTime().AddSeconds(60));

            Assert.Equal(Enumerable.Range(0, 35).Select(i => (double)i), values.Select(d => d.value));
        }

        [Fact]
        public void SplitArchiveWithAnEmptyActiveFileIsReadFromItsParts()
        {
            var start = WriteSplitArchive(31);
            // as right after a part was closed: the active file holds its header only
            using (var active = new FileStream(Path.Combine(dir, "split.gdf"), FileMode.Open))
                active.SetLength(Mrs.GdfArchive.HeaderLength);

            var values = Read(Path.Combine(dir, "split.gdf"), StorageMode.SplitArchive, start.ToLocalTime().AddSeconds(-5), start.ToLocalTime().AddSeconds(60));

            Assert.Equal(Enumerable.Range(0, 30).Select(i => (double)i), values.Select(d => d.value));
        }

        [Fact]
        public void WrappedRingBufferWithAPartialLastRecordIsRead()
        {
            var start = WriteRingBuffer(80, i => i * 1.5);
            using (var file = new FileStream(Path.Combine(dir, "ring.gdf"), FileMode.Append))
                file.Write(new byte[7], 0, 7);

            var values = Read(Path.Combine(dir, "ring.gdf"), StorageMode.RingBuffer, start.ToLocalTime().AddSeconds(-5), start.ToLocalTime().AddSeconds(100));

            Assert.Equal(Enumerable.Range(30, 50).Select(i => i * 1.5), values.Select(d => d.value));
        }

        [Fact]
        public void PointsEndInTimeOrderWhenTheRangeEndsInsideTheArchive()
        {
            var start = WriteRingBuffer(40, i => i);

            var values = new List<Data>();
            using (var hdp = new HistoricalDataProvider(Path.Combine(dir, "ring.gdf"), StorageMode.RingBuffer, new SortedList<short, int> { { 0, 0 } }))
            {
                hdp.ValueAdded += (s, e) => values.Add(e.Data);
                hdp.GetHistoricalData(start.ToLocalTime().AddSeconds(10), start.ToLocalTime().AddSeconds(20), true, true, true, 2000);
            }

            Assert.Equal(values.OrderBy(d => d.timeStamp).Select(d => d.value), values.Select(d => d.value));
            Assert.Equal(21.0, values.Last().value);
        }

        [Fact]
        public void RangeNarrowerThanOneTickPerPixelReturns()
        {
            var start = WriteRingBuffer(20, i => i);

            var at = start.ToLocalTime().AddSeconds(10);
            var read = System.Threading.Tasks.Task.Run(() => Read(Path.Combine(dir, "ring.gdf"), StorageMode.RingBuffer, at, at));

            Assert.True(read.Wait(TimeSpan.FromSeconds(60)));
            Assert.Contains(10.0, read.Result.Select(d => d.value));
        }
    }
}
