/*
 * Reads historical samples from one archive and condenses them for a chart of a given pixel width.
 * The constructor takes the filter from the keys of the ID-to-series mapping and opens the
 * IArchiveStream matching the storage mode. GetHistoricalData requests a time range from the
 * stream, walks its records, groups valid values of filtered IDs into one-pixel time slices and
 * raises ValueAdded with the entry, minimum, maximum and exit sample of each slice; samples with
 * invalid flags pass through at once, and the first sample past the range retires its ID.
 * OnValueAdded attaches the series index from the mapping before raising the event. Stop sets a
 * volatile flag checked between records and before each event, and Dispose stops the provider and
 * disposes the stream.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds
{
    /// <summary>
    /// Coordinates archive associated <see cref="ChartControlMds"/> to get historical data.
    /// </summary>
    internal class HistoricalDataProvider : IDisposable
    {
        #region fields
        // Used objects for locks.
        private readonly object startLock = new object();
        /// <summary>
        /// Guards the two handler fields, both in the event accessors and when OnValueAdded or
        /// OnValueReplaced take a snapshot of them.
        /// </summary>
        private readonly object eventLock = new object();
        /// <summary>
        /// Serialises GetHistoricalData runs and assignments to the filter, so the filter and the
        /// shared filterHelper table never change during a read.
        /// </summary>
        private readonly object hdLock = new object();

        // Giving up to date information about the work of the HistoricalDataProvider.
        private volatile bool stop;
        private volatile bool running;

        /// <summary>
        /// Set by Dispose and checked under hdLock at the start of GetHistoricalData, which then
        /// throws ObjectDisposedException.
        /// </summary>
        private volatile bool isDisposed;

        private const byte RECORD_SIZE = 19;

        // Default size of the preheader
        private const int DEFAULT_PREHEADER_SIZE = 100;

        private const int MIN_INDEX_DISTANCE = 10485760;

        private string archiveUri;

        /// <summary>
        /// Position i in this array is also the slot index into the per-slice entry, min, max and
        /// exit arrays.
        /// </summary>
        private short[] filter;
        /// <summary>
        /// Lookup table indexed directly by ID, true while that ID still takes part in the current
        /// read; with short.MaxValue slots only IDs 0 to 32766 fit.
        /// </summary>
        private bool[] filterHelper = new bool[short.MaxValue];
        
        private IArchiveStream archiveStream;

        private StorageMode storageMode;

        /// <summary>
        /// Every ID that reaches OnValueAdded must be a key here, otherwise the lookup throws
        /// KeyNotFoundException; filtered IDs always are, because the filter is built from these
        /// keys.
        /// </summary>
        private SortedList<short, int> idToSeriesIndexMappings;

        #endregion fields

        #region events

        /// <summary>
        /// Backing delegate for ValueAdded; the custom accessors change it only under eventLock.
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

        /// <summary>
        /// Backing delegate for ValueReplaced, guarded the same way as valueAdded.
        /// </summary>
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
        #endregion events

        #region properties

        internal string ArchiveUri
        {
            get { return archiveUri; }
        }

        /// <summary>
        /// Gets or sets the filter. Filter isn't changeable while running.
        /// </summary>
        internal short[] Filter
        {
            get { return filter; }
            // Duplicates are rejected before the lock is taken; the assignment itself waits for
            // any running read to finish.
            private set
            {

                if (!CheckForUniqueElements(value))
                {
                    throw new ArgumentException("Not all IDs specified in the filter are unique.", "this.filter");
                }

                lock (hdLock)
                {
                    filter = value;
                }
            }
        }

        #endregion properties

        #region constructors

        /// <summary>
        /// The mapping is kept by reference, and the stream receives the same filter array the
        /// provider uses.
        /// </summary>
        internal HistoricalDataProvider(string archiveUri, StorageMode storageMode, SortedList<short, int> idToSeriesIndexMappings)
        {
            this.archiveUri = archiveUri;
            this.storageMode = storageMode;
            this.idToSeriesIndexMappings = idToSeriesIndexMappings;

            // SortedList keys are unique and ascending, so the uniqueness check always passes here
            // and the filter is in ascending ID order.
            this.Filter = idToSeriesIndexMappings.Keys.ToArray();

            // Any failure, including the unknown-mode exception below, is rethrown as an
            // ExternalException whose message is the resource text followed by the URI, with the
            // original as inner exception.
            try
            {
                switch (storageMode)
                {
                    case StorageMode.RingBuffer:
                        archiveStream = new RingBufferStream(archiveUri, filter);
                        break;

                    case StorageMode.SplitArchive:
                        archiveStream = new SplitArchiveStream(archiveUri, filter);
                        break;

                    case StorageMode.SqlArchive:
                        archiveStream = new SqlArchiveStream(archiveUri, filter);
                        break;

                    default:
                        throw new Exception("No such storage mode: " + storageMode);
                }
            }
            catch (Exception ex)
            {
                throw new ExternalException(Resource.OpenDataSourceFailed + this.archiveUri, ex);
            }
        }

        #endregion constructors

        #region methods

        /// <summary>
        /// Only sets the flag: a running read notices it after the current record, and OnValueAdded
        /// suppresses further events; the next GetHistoricalData call clears it again.
        /// </summary>
        public void Stop()
        {
            stop = true;
        }

        /// <summary>
        /// Compares every pair, so it takes quadratic time; an empty or one-element array is
        /// unique. For {3, 7, 3} the pair i=0, j=2 matches and it returns false.
        /// </summary>
        private bool CheckForUniqueElements(short[] array)
        {
            int n = array.Length;

            for (int i = 0; i < n - 1; i++)
            {
                for (int j = i + 1; j < n; j++)
                {
                    if (array[i] == array[j])
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Retrieves the historical data of one time range. For every pixel column the entry, minimum, maximum and exit
        /// value of each filtered ID is delivered. For each ID the first value after the range is delivered too; reading
        /// ends when every ID has passed the range or when there is no more historical data.
        /// A sent stop command could be inaccurate if the data provider just finished the work.
        /// </summary>
        /// <param name="from">The start of the time range.</param>
        /// <param name="to">The end of the time range.</param>
        /// <param name="widthInPixel">Pixel width on screen, to adjust the frequency of the data points.</param>
        internal void GetHistoricalData(DateTime from, DateTime to, bool includePointBeforeRange, bool includePointAfterRange, bool seekBackwards, int widthInPixel)
        {
            lock (hdLock)
            {
                if (isDisposed)
                    throw new ObjectDisposedException("HistoricalDataProvider");
                // Clears a Stop issued before this call, so only a Stop arriving during the read
                // cancels it.
                stop = false;

                // A zero or negative width or an empty filter returns without any event.
                if (widthInPixel < 1 || filter.Length == 0)
                {
                    return;
                }

                TimeSpan timeSpan = new TimeSpan();
                DateTime dateTimenext = new DateTime();
                
                // Aggregates of the current slice, one slot per filter position; null means that
                // ID has no valid sample in this slice yet.
                Data[] entry = new Data[filter.Length];
                Data[] exit = new Data[filter.Length];
                Data[] min = new Data[filter.Length];
                Data[] max = new Data[filter.Length];
                // Flushes the current slice: for each filter position in order it raises the
                // non-null entry, min, max and exit samples, then starts empty arrays. One sample
                // can be raised several times: a slice holding a single sample has it as entry,
                // min and max, with exit still null, so it is raised three times.
                Action onWidthOver = new Action(() =>
                    {
                        for (int i = 0; i < filter.Length; i++)
                        {
                            if (entry[i] != null)
                            {
                                OnValueAdded(new ValueEventArgs(entry[i]));
                            }
                            if (min[i] != null)
                            {
                                OnValueAdded(new ValueEventArgs(min[i]));
                            }
                            if (max[i] != null)
                            {
                                OnValueAdded(new ValueEventArgs(max[i]));
                            }
                            if (exit[i] != null)
                            {
                                OnValueAdded(new ValueEventArgs(exit[i]));
                            }
                        }
                        entry = new Data[filter.Length];
                        exit = new Data[filter.Length];
                        min = new Data[filter.Length];
                        max = new Data[filter.Length];
                    });
                    
                // If the stream cannot serve the range, nothing is raised, not even a final flush.
                if (archiveStream.Request(from, to))
                {
                    Data current;

                    // Marks every filtered ID as still wanted; marks are cleared when an ID passes
                    // the range and by the finally block.
                    for (int i = 0; i < filter.Length; i++)
                    {
                        filterHelper[filter[i]] = true;
                    }

                    // Slice width is the range divided by the pixel count, at least one tick. For
                    // 10 s (100,000,000 ticks) over 500 pixels a slice is 200,000 ticks, 20 ms; a
                    // reversed range gives negative ticks and falls back to one tick.
                    timeSpan = new TimeSpan(Math.Max(1L, (to - from).Ticks / widthInPixel));
                    dateTimenext = from.Add(timeSpan);

                    try
                    {
                        do
                        {
                            current = archiveStream.CurrentData;

                            // Records of IDs outside the filter, or of IDs already retired in this
                            // read, are skipped.
                            if (filterHelper[current.id])
                            {
                                // Past the range, only this ID's pending slice is flushed early,
                                // then the sample itself is raised and the ID retired; the read
                                // ends once no filtered ID is still marked.
                                if (current.timeStamp > to)
                                {
                                    bool cancel = true;

                                    for (int i = 0; i < filter.Length; i++)
                                    {
                                        if (filter[i] == current.id)
                                        {
                                            if (entry[i] != null)
                                            {
                                                OnValueAdded(new ValueEventArgs(entry[i]));
                                            }
                                            if (min[i] != null)
                                            {
                                                OnValueAdded(new ValueEventArgs(min[i]));
                                            }
                                            if (max[i] != null)
                                            {
                                                OnValueAdded(new ValueEventArgs(max[i]));
                                            }
                                            if (exit[i] != null)
                                            {
                                                OnValueAdded(new ValueEventArgs(exit[i]));
                                            }
                                            entry[i] = null;
                                            min[i] = null;
                                            max[i] = null;
                                            exit[i] = null;
                                            break;
                                        }
                                    }

                                    // The first sample after the range is always raised, so the
                                    // chart can draw the line out to the range's end.
                                    OnValueAdded(new ValueEventArgs(current));

                                    filterHelper[current.id] = false;

                                    // cancel stays true only if no filtered ID is still marked.
                                    for (int i = 0; i < filter.Length; i++)
                                    {
                                        if (filterHelper[filter[i]])
                                        {
                                            cancel = false;
                                            break;
                                        }
                                    }
                                    if (cancel)
                                    {
                                        break;
                                    }
                                }
                                else if (!current.flags.IsValidValue())
                                {
                                    // Samples with invalid flags are raised at once without
                                    // joining the aggregates or moving the slice boundary, so they
                                    // can reach handlers before earlier valid samples of the same
                                    // slice.
                                    OnValueAdded(new ValueEventArgs(current));
                                }
                                else
                                {
                                    int dataIndex = -1;
                                    double value = current.value;
                                    
                                    // Crossing the boundary flushes every ID's slice, then
                                    // advances the boundary by whole slices past the sample, so
                                    // empty slices raise nothing. With 20 ms slices and the
                                    // boundary at 20 ms, a sample at 65 ms moves it to 40, 60 and
                                    // then 80 ms. A sample earlier than from lies below the first
                                    // boundary and joins the first slice.
                                    if (current.timeStamp >= dateTimenext)
                                    {
                                        onWidthOver();
                                        do
                                        {
                                            dateTimenext = dateTimenext.Add(timeSpan);
                                        }
                                        while (current.timeStamp >= dateTimenext);
                                    }

                                    // The filter holds unique IDs and only filtered IDs are
                                    // marked, so exactly one position matches here.
                                    for (int i = 0; i < filter.Length; i++)
                                    {
                                        if (filter[i] == current.id)
                                        {
                                            dataIndex = i;
                                        }
                                    }
                                    if (dataIndex != -1)
                                    {
                                        // The first sample in a slice is its entry; each later one
                                        // overwrites exit, so exit ends as the last sample and
                                        // stays null when the slice has only one.
                                        if (entry[dataIndex] == null)
                                        {
                                            entry[dataIndex] = current;
                                        }
                                        else
                                        {
                                            exit[dataIndex] = current;
                                        }
                                        // Strict comparisons keep the earliest sample when values
                                        // tie for the minimum or maximum.
                                        if (min[dataIndex] != null)
                                        {
                                            if (min[dataIndex].value > value)
                                            {
                                                min[dataIndex] = current;
                                            }
                                        }
                                        else
                                        {
                                            min[dataIndex] = current;
                                        }
                                        if (max[dataIndex] != null)
                                        {
                                            if (max[dataIndex].value < value)
                                            {
                                                max[dataIndex] = current;
                                            }
                                        }
                                        else
                                        {
                                            max[dataIndex] = current;
                                        }
                                    }
                                }
                            }
                        } while (!stop && archiveStream.MoveNext());
                        // Flushes the slices of IDs not yet retired, whether the loop ended by
                        // cancel, Stop or end of data; after a Stop, OnValueAdded drops these
                        // events. An exception skips this flush.
                        onWidthOver();
                    }
                    finally
                    {
                        // Clears the marks even when an exception escapes, so the shared table
                        // starts clean for the next read.
                        for (int i = 0; i < filter.Length; i++)
                        {
                            filterHelper[filter[i]] = false;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The handler is copied under eventLock so a concurrent remove cannot clear it between the
        /// check and the call; it then runs outside that lock but on the reading thread while
        /// hdLock is still held.
        /// </summary>
        private void OnValueAdded(ValueEventArgs e)
        {
            // Sets the series index on the arguments before any handler sees them.
            e.SeriesIndex = idToSeriesIndexMappings[e.Data.id];
            EventHandler<ValueEventArgs> handler;
            lock (eventLock)
            {
                handler = valueAdded;
            }
            // to be safe from pending threads after stop of the data provider,
            // no value added is delivered to the control, if data provider is stopped 
            if (handler != null && !stop)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Same snapshot-and-stop pattern as OnValueAdded, applied to ValueReplaced.
        /// </summary>
        private void OnValueReplaced(ValueEventArgs e)
        {
            e.SeriesIndex = idToSeriesIndexMappings[e.Data.id];
            EventHandler<ValueEventArgs> handler;
            lock (eventLock)
            {
                handler = valueReplaced;
            }
            if (handler != null && !stop)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Releases all resources used by this <see cref="HistoricalDataProvider"/>.
        /// </summary>
        public void Dispose()
        {
            // The flag is set first so later reads throw, then Stop silences a running read's
            // events before the stream is disposed; Dispose does not take hdLock.
            isDisposed = true;
            Stop();
            archiveStream.Dispose();
        }
        #endregion methods
    }

    /// <summary>
    /// Provides data for <see cref="HistoricalDataProvider.ValueAdded"/> and <see cref="HistoricalDataProvider.ValueReplaced"/>.
    /// </summary>
    internal class ValueEventArgs : EventArgs
    {
        internal Data Data { get; private set; }
        /// <summary>
        /// Settable so OnValueAdded or OnValueReplaced can fill it from the ID-to-series mapping
        /// just before handlers run.
        /// </summary>
        internal int SeriesIndex { get; set; }

        internal ValueEventArgs(Data data)
        {
            this.Data = data;
        }
    }
}
