/*
 * Reads archived records for a set of variable ids over a time range and raises them as chart
 * points. The constructor opens a ring-buffer, split or SQL archive stream filtered to the ids in
 * the id-to-series map. GetHistoricalData walks the stream under hdLock and splits the range into
 * one time bucket per pixel of width. For each id it emits the first, minimum, maximum and last
 * valid record of each bucket, invalid records as they arrive, and the first record after the
 * range. Each emitted record is mapped to its series index and raised through ValueAdded unless
 * Stop has been called.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Linq;
using Velvibex.CommonTypes;
using Velvibex.GaldaTia.Ms.Common;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Tools;

namespace Velvibex.GaldaTia.Mds
{
    /// <summary>
    /// This class iterates over ValueQueue in the Monitoring Database.
    /// It is used to return historic data for the given variable.
    /// </summary>
    class HistoricalDataProvider : IDisposable
    {
        #region Private properties
        private IArchiveStream archiveStream;
        private volatile bool stop;
        private volatile bool running;
        private volatile bool isDisposed;
        /// <summary>
        /// One flag per record id, indexed directly by id. It is set for the filter ids during a
        /// query and cleared in that query's finally block.
        /// </summary>
        private bool[] filterHelper = new bool[Int16.MaxValue];
        #endregion

        #region Internal events
        /// <summary>
        /// Handlers are added and removed under eventLock so OnValueAdded can take a consistent
        /// snapshot from another thread.
        /// </summary>
        private EventHandler<ValueEventArgs> valueAdded;
        internal event EventHandler<ValueEventArgs> ValueAdded
        {
            add
            {
                lock (eventLock)
                {
                    valueAdded += value;
                }
            }
            remove
            {
                lock (eventLock)
                {
                    valueAdded -= value;
                }
            }
        }

        private EventHandler<ValueEventArgs> valueReplaced;
        internal event EventHandler<ValueEventArgs> ValueReplaced
        {
            add
            {
                lock (eventLock)
                {
                    valueReplaced += value;
                }
            }
            remove
            {
                lock (eventLock)
                {
                    valueReplaced -= value;
                }
            }
        }
        #endregion

        #region Internal properties
        internal string ArchiveUri
        {
            get
            {
                return archiveUri;
            }
        }
        internal short[] Filter
        {
            get
            {
                return filter;
            }
            // Rejects arrays with repeated ids by throwing ArgumentException; the assignment is
            // made under hdLock so it cannot change during a running query.
            private set
            {
                if (!CheckForUniqueElements(value))
                {
                    throw new System.ArgumentException("Not all IDs specified in the filter are unique.", "this.filter");
                }

                lock (hdLock)
                {
                    filter = value;
                }
            }
        }
        #endregion

        #region Private fields
        private string archiveUri;
        private short[] filter;
        private StorageMode storageMode;
        #endregion

        #region Private properties
        /// <summary>
        /// Maps record id to chart series index. Its keys become the filter, so every record that
        /// passes the filter has an entry for OnValueAdded.
        /// </summary>
        private SortedList<short, int> idToSeriesIndexMappings;
        #endregion

        #region Public properties
        public bool IsDisposed
        {
            get
            {
                return isDisposed;
            }
        }
        #endregion

        #region Constants
        const byte RECORD_SIZE = 19;
        const int DEFAULT_PREHEADER_SIZE = 100;
        const int MIN_INDEX_DISTANCE = 1024 * 1024 * 10;
        #endregion

        #region Locks
        private readonly object startLock = new object();
        private readonly object eventLock = new object();
        private readonly object hdLock = new object();
        #endregion

        internal HistoricalDataProvider(string archiveUri, StorageMode storageMode, SortedList<short, int> idToSeriesIndexMappings)
        {
            this.archiveUri = archiveUri;
            this.storageMode = storageMode;
            this.idToSeriesIndexMappings = idToSeriesIndexMappings;
            // The filter is set first because each stream constructor receives it.
            Filter = idToSeriesIndexMappings.Keys.ToArray();
            try
            {
                switch (storageMode)
                {
                    case StorageMode.RingBuffer:
                        this.archiveStream = new RingBufferStream(archiveUri, filter);
                        break;
                    case StorageMode.SplitArchive:
                        this.archiveStream = new SplitArchiveStream(archiveUri, filter);
                        break;
                    case StorageMode.SqlArchive:
                        this.archiveStream = new SqlArchiveStream(archiveUri, filter);
                        break;
                    default:
                        throw new Exception("No such storage mode: " + storageMode.ToString());
                }
            }
            catch (Exception e)
            {
                // Any failure, including an unknown storage mode, is rethrown as ExternalException
                // with the archive URI appended to the message.
                throw new System.Runtime.InteropServices.ExternalException(Resource.OpenDataSourceFailed + this.archiveUri, e);
            }
        }


        public void Stop()
        {
            stop = true;
        }


        /// <summary>
        /// Compares every pair; arrays with zero or one element pass.
        /// </summary>
        private bool CheckForUniqueElements(short[] array)
        {
            for (int ix1 = 0; ix1 < array.Length - 1; ix1++)
            {
                for (int ix2 = ix1 + 1; ix2 < array.Length; ix2++)
                {
                    if (array[ix1] == array[ix2])
                    {
                        return false;
                    }
                }
            }
            return true;
        }


        /// <summary>
        /// Runs on the caller's thread while holding hdLock, so overlapping calls run one after
        /// another. stop is reset here, so a Stop issued before the call has no effect on it.
        /// </summary>
        internal void GetHistoricalData(DateTime from, DateTime to, bool includePointBeforeRange, bool includePointAfterRange, bool seekBackwards, int widthInPixel)
        {
            lock (hdLock)
            {
                if (isDisposed)
                {
                    throw new ObjectDisposedException("HistoricalDataProvider");
                }

                stop = false;

                // A zero width or an empty filter returns with no events.
                if (widthInPixel < 1 || filter.Length == 0)
                {
                    return;
                }

                // Similar to statistic.
                var pointDuration = TimeSpan.Zero;
                var next = DateTime.MinValue;
                var entryValues = new Data[filter.Length];
                var exitValues = new Data[filter.Length];
                var minValues = new Data[filter.Length];
                var maxValues = new Data[filter.Length];

                // Emits the bucket of each id in the order entry, min, max, exit, then starts
                // empty buckets. The same record can be raised several times: a bucket holding one
                // record raises it as entry, min and max.
                Action fire = () =>
                {
                    for (int ix = 0; ix < filter.Length; ix++)
                    {
                        if (entryValues[ix] != null)
                        {
                            OnValueAdded(new ValueEventArgs(entryValues[ix]));
                        }

                        if (minValues[ix] != null)
                        {
                            OnValueAdded(new ValueEventArgs(minValues[ix]));
                        }

                        if (maxValues[ix] != null)
                        {
                            OnValueAdded(new ValueEventArgs(maxValues[ix]));
                        }

                        if (exitValues[ix] != null)
                        {
                            OnValueAdded(new ValueEventArgs(exitValues[ix]));
                        }
                    }

                    entryValues = new Data[filter.Length];
                    exitValues = new Data[filter.Length];
                    minValues = new Data[filter.Length];
                    maxValues = new Data[filter.Length];
                };

                // When the request fails, no events are raised; filterHelper has not been set yet,
                // so nothing needs clearing.
                if (!archiveStream.Request(from, to))
                {
                    return;
                }

                for (int ix = 0; ix < filter.Length; ix++)
                {
                    filterHelper[filter[ix]] = true;
                }

                // Bucket width is the range divided by the pixel count, at least one tick. For
                // example, a 10-minute range at 600 pixels gives 1 s buckets, and the first
                // boundary is from + 1 s.
                pointDuration = TimeSpan.FromTicks(Math.Max(1L, (to - from).Ticks / widthInPixel));
                next = from + pointDuration;

                try
                {
                    while (true)
                    {
                        Data data = archiveStream.CurrentData;

                        // Records of other ids are skipped, but the stream still advances past
                        // them.
                        if (filterHelper[data.id])
                        {
                            // The first record after the range for an id flushes that id's bucket
                            // and is raised as its trailing point. Clearing the id's flag ignores
                            // its later records, and the query ends once every id has passed the
                            // range.
                            if (data.timeStamp > to)
                            {
                                bool exitAfter = true;
                                for (int ix = 0; ix < filter.Length; ix++)
                                {
                                    if (filter[ix] == data.id)
                                    {
                                        if (entryValues[ix] != null)
                                        {
                                            OnValueAdded(new ValueEventArgs(entryValues[ix]));
                                        }

                                        if (minValues[ix] != null)
                                        {
                                            OnValueAdded(new ValueEventArgs(minValues[ix]));
                                        }

                                        if (maxValues[ix] != null)
                                        {
                                            OnValueAdded(new ValueEventArgs(maxValues[ix]));
                                        }

                                        if (exitValues[ix] != null)
                                        {
                                            OnValueAdded(new ValueEventArgs(exitValues[ix]));
                                        }

                                        entryValues[ix] = null;
                                        exitValues[ix] = null;
                                        minValues[ix] = null;
                                        maxValues[ix] = null;
                                        break;
                                    }
                                }

                                OnValueAdded(new ValueEventArgs(data));

                                filterHelper[data.id] = false;
                                for (int ix = 0; ix < filter.Length; ix++)
                                {
                                    if (filterHelper[filter[ix]])
                                    {
                                        exitAfter = false;
                                        break;
                                    }
                                }

                                if (exitAfter)
                                {
                                    break;
                                }
                            }
                            else if (!data.flags.IsValidValue())
                            {
                                // Invalid records are raised at once and not aggregated, so they
                                // can come before points from their bucket that fire raises later.
                                OnValueAdded(new ValueEventArgs(data));
                            }
                            else
                            {
                                // Statistics
                                int valueIndex = -1;
                                double value = data.value;

                                // A record past the boundary flushes every id, then the boundary
                                // advances in whole steps past the record. With the boundary at
                                // 10:00:01, a 1 s step and a record at 10:00:03.5, the new
                                // boundary is 10:00:04.
                                if (data.timeStamp >= next)
                                {
                                    fire();

                                    do
                                    {
                                        next = next.Add(pointDuration);
                                    }
                                    while (data.timeStamp >= next);
                                }

                                for (int ix = 0; ix < filter.Length; ix++)
                                {
                                    if (filter[ix] == data.id)
                                    {
                                        valueIndex = ix;
                                    }
                                }

                                if (valueIndex != -1)
                                {
                                    // The first record of a bucket is its entry; each later one
                                    // overwrites exit, so exit ends up as the last.
                                    if (entryValues[valueIndex] == null)
                                    {
                                        entryValues[valueIndex] = data;
                                    }
                                    else
                                    {
                                        exitValues[valueIndex] = data;
                                    }

                                    if (minValues[valueIndex] != null)
                                    {
                                        // Strict comparisons keep the earliest record among equal
                                        // minima and equal maxima.
                                        if (minValues[valueIndex].value > value)
                                        {
                                            minValues[valueIndex] = data;
                                        }
                                    }
                                    else
                                    {
                                        minValues[valueIndex] = data;
                                    }

                                    if (maxValues[valueIndex] != null)
                                    {
                                        if (maxValues[valueIndex].value < value)
                                        {
                                            maxValues[valueIndex] = data;
                                        }
                                    }
                                    else
                                    {
                                        maxValues[valueIndex] = data;
                                    }
                                }
                            }
                        }

                        // Stop or the end of the stream flushes the remaining buckets and returns;
                        // after Stop, OnValueAdded suppresses what fire raises.
                        if (stop || !archiveStream.MoveNext())
                        {
                            fire();
                            return;
                        }
                    }

                    // Reached only through the break taken when every id has passed the range.
                    fire();
                }
                finally
                {
                    for (int ix = 0; ix < filter.Length; ix++)
                    {
                        // Runs even when an exception is thrown, so the next query starts with all
                        // flags clear.
                        filterHelper[filter[ix]] = false;
                    }
                }
            } // lock
        }


        private void OnValueAdded(ValueEventArgs e)
        {
            // Fills in the series index before raising. The handler snapshot is taken under
            // eventLock and invoked outside it, and nothing is raised once stop is set.
            e.SeriesIndex = idToSeriesIndexMappings[e.Data.id];

            EventHandler<ValueEventArgs> eh;
            lock (eventLock)
            {
                eh = valueAdded;
            }

            if (eh != null && !stop)
            {
                eh(this, e);
            }
        }


        private void OnValueReplaced(ValueEventArgs e)
        {
            e.SeriesIndex = idToSeriesIndexMappings[e.Data.id];

            EventHandler<ValueEventArgs> eh;
            lock (eventLock)
            {
                eh = valueReplaced;
            }

            if (eh != null && !stop)
            {
                eh(this, e);
            }
        }

        public void Dispose()
        {
            // Does not wait for hdLock: a running query ends after its current record, and later
            // calls to GetHistoricalData throw ObjectDisposedException.
            isDisposed = true;
            Stop();
            archiveStream.Dispose();
        }
    }

    internal class ValueEventArgs : EventArgs
    {
        internal Data Data { get; private set; }
        /// <summary>
        /// Settable because OnValueAdded fills it in from the id mapping after construction.
        /// </summary>
        internal int SeriesIndex { get; set; }

        internal ValueEventArgs(Data data)
        {
            this.Data = data;
        }
    }

    struct PreHeader
    {
        internal string formatIdentifier;
        internal int formatVersion;
        internal int xmlLength;
        internal int headerLength;
        internal long pointer;

        internal PreHeader(byte[] data)
        {
            // The bytes are read as UTF-8 text, trailing whitespace is trimmed and the rest is
            // split on whitespace into identifier, version, XML length, header length and pointer.
            // Fewer parts or non-numeric fields make the parse throw.
            string[] parts = System.Text.Encoding.UTF8.GetString(data).TrimEnd((char[])null).Split((char[])null);

            formatIdentifier = parts[0];
            formatVersion = Int32.Parse(parts[1]);
            xmlLength = Int32.Parse(parts[2]);
            headerLength = Int32.Parse(parts[3]);
            pointer = Int64.Parse(parts[4]);
        }

        internal PreHeader(string formatIdentifier, int formatVersion, int xmlLength, int headerLength, long pointer)
        {
            this.formatIdentifier = formatIdentifier;
            this.formatVersion = formatVersion;
            this.xmlLength = xmlLength;
            this.headerLength = headerLength;
            this.pointer = pointer;
        }
    }

    /// <summary>
    /// One archive record: variable id, timestamp, value and flags.
    /// </summary>
    internal class Data
    {
        internal const int RecordLength = 19;
        internal short id;
        internal DateTime timeStamp;
        internal double value;
        internal VariableFlags flags;

        internal Data(short id, DateTime timeStamp, double value, VariableFlags flags)
        {
            this.id = id;
            // The timestamp is stored converted to local time, so every Data compares and prints
            // in local time.
            this.timeStamp = timeStamp.ToLocalTime();
            this.value = value;
            this.flags = flags;
        }

        public bool Equals(Data data)
        {
            return
                this.id == data.id &&
                this.timeStamp == data.timeStamp &&
                this.value == data.value &&
                this.flags == data.flags;
        }

        public override string ToString()
        {
            // Milliseconds are appended as a plain number, so 5 ms reads as ".5".
            return id.ToString() + " " + timeStamp.ToLongTimeString() + "." + timeStamp.Millisecond.ToString() + " " + value.ToString() + " " + flags.ToString();
        }
    }
}
