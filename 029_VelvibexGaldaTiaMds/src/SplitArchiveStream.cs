/*
 * Reads an archive of fixed 19-byte records split over files in one directory: the base file named
 * by archiveUri plus parts whose names extend it with a start and end time. A request
 * binary-searches the open file for a time, first switching to the part whose range covers it, and
 * MoveNext rolls over into the next part at a file's end. A part's time range comes from its file
 * name, or for the base file from the first and last record timestamps, read as an Int64 two bytes
 * into each record. fs, br, currentPosition and currentData are replaced together under fsLock
 * whenever a part is opened.
 */
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Ms.Common;
using System;
using System.IO;
using System.Linq;

namespace Velvibex.GaldaTia.Mds
{
    internal class SplitArchiveStream : ArchiveStreamBase
    {
        /// <summary>
        /// Two of these 19-character stamps joined by '_' make up the dates in a part's name.
        /// </summary>
        private const string FILE_DATETIME_FORMAT = "yyyy-MM-dd HH.mm.ss";
        private const int RECORDS_IN_10MB = 551882;
        /// <summary>
        /// Offset of the first record when the base file's range is read from its contents.
        /// </summary>
        private const long ARCHIVE_DATA_OFFSET = 1048576;
        private string archiveUri;
        /// <summary>
        /// Lower-cased and sorted parts with the base file last; rebuilt from disk before each
        /// search.
        /// </summary>
        private string[] archiveUris;
        private DateTime archiveStart, archiveEnd;
        private long currentPosition;

        private SplitArchiveStream() : base() { }
        /// <summary>
        /// The base class opens the file, so the stream starts on the base file and its lower-cased
        /// name becomes archiveUri.
        /// </summary>
        internal SplitArchiveStream(string archiveUri, short[] filter)
            : base(archiveUri, filter)
        {
            this.archiveUri = fs.Name.ToLower();
            SetStartEnd();
        }

        private void SetStartEnd()
        {
            // The base file is recognised by its path; any other open file is a part whose range
            // is in its name.
            if (fs.Name.EndsWith(archiveUri, true, null))
            {
                lock (fsLock)
                {
                    if (fs.Length < ARCHIVE_DATA_OFFSET + 19)
                        archiveEnd = archiveStart = default(DateTime);
                    else
                    {
                        long position = fs.Position;
                        fs.Position = ARCHIVE_DATA_OFFSET + 2;
                        archiveStart = DateTime.FromBinary(br.ReadInt64()).ToLocalTime();
                        // Start of the last complete record plus two. Example: 40 data bytes give
                        // remainder 2, so the position is the data offset + 19 + 2, inside the
                        // second record.
                        fs.Position = fs.Length - 19 - (fs.Length - ARCHIVE_DATA_OFFSET) % 19 + 2;
                        archiveEnd = DateTime.FromBinary(br.ReadInt64()).ToLocalTime();
                        fs.Position = position;
                    }
                }
            }
            else
            {
                string fileNameLower = fs.Name.ToLower();
                // Skips one separator character after the base name (archiveUri minus ".gdf") and
                // stops before the four-character extension; text longer than 39 characters loses
                // its last four.
                string strDates = fileNameLower.Substring(archiveUri.Length - 3, fileNameLower.Length - archiveUri.Length - 1);

                if (strDates.Length > FILE_DATETIME_FORMAT.Length * 2 + 1)
                    strDates = strDates.Substring(0, strDates.Length - 4);

                try
                {
                    // ParseExact yields an unspecified kind, which ToLocalTime treats as UTC. A
                    // malformed name or one without '_' falls to the catch and leaves both times
                    // at default.
                    archiveStart = DateTime.ParseExact(strDates.Split('_')[0], FILE_DATETIME_FORMAT, null).ToLocalTime();
                    archiveEnd = DateTime.ParseExact(strDates.Split('_')[1], FILE_DATETIME_FORMAT, null).ToLocalTime();
                }
                catch (Exception)
                {
                    archiveEnd = archiveStart = default(DateTime);
                }
            }
        }

        /// <summary>
        /// Rereads only the last record time, so the base file's range follows its current length.
        /// </summary>
        private void SetEnd()
        {
            lock (fsLock)
            {
                if (fs.Length < ARCHIVE_DATA_OFFSET + 19)
                    archiveEnd = archiveStart = default(DateTime);
                else
                {
                    long position = fs.Position;
                    fs.Position = fs.Length - 19 - (fs.Length - ARCHIVE_DATA_OFFSET) % 19 + 2;
                    archiveEnd = DateTime.FromBinary(br.ReadInt64()).ToLocalTime();
                    fs.Position = position;
                }
            }
        }

        /// <summary>
        /// Positions the stream on the last record at or before from and returns true; if the part
        /// found starts after from, it stays on that part's first record. Example: times 10,20,30
        /// and from 25: mid is 20, the next is 30 &gt; 25, so it steps back to 20. False when from
        /// is past the file's last record.
        /// </summary>
        public override bool Request(DateTime from, DateTime to)
        {
            currentRequestParameters = new CurrentHdRequestParameters(from, to);

            if (fs.Length < preHeader.headerLength + 19)
            {
                if (!CheckForData())
                    return false;
            }

            if (fs.Name.EndsWith(archiveUri, true, null))
                SetEnd();

            if (from < archiveStart || from > archiveEnd)
            {
                if (!SeekFile(from))
                    return false;

                SetStartEnd();

                if (archiveStart > from)
                    return true;
            }

            // Integer division ignores a trailing partial record.
            long recordCount = (fs.Length - preHeader.headerLength) / 19;
            long right = recordCount - 1;
            long left = 0;

            while (left <= right)
            {
                long m = (left + right) / 2;
                InternalSeek(m * 19);
                DateTime t = CurrentData.timeStamp;

                if (t > from)
                {
                    if (m > 0)
                    {
                        MovePrevious();
                        if (CurrentData.timeStamp < from)
                            return true;
                    }
                    else
                        return true;

                    right = m - 1;
                }
                else
                {
                    if (t < from)
                    {
                        if (m < recordCount - 1)
                        {
                            MoveNext();
                            if (CurrentData.timeStamp > from)
                            {
                                MovePrevious();
                                return true;
                            }
                        }
                        else
                        {
                            return false;
                        }

                        left = m + 1;
                    }
                    else
                        return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Offset is relative to the first record and must be a multiple of 19; clearing
        /// currentData makes the next CurrentData read load the new record.
        /// </summary>
        private bool InternalSeek(long offset)
        {
            offset += preHeader.headerLength;

            if (offset > fs.Length || offset < preHeader.headerLength)
                return false;

            if ((offset - preHeader.headerLength) % 19 != 0)
                throw new Exception();

            fs.Seek(offset, SeekOrigin.Begin);
            currentPosition = offset;
            currentData = null;

            return true;
        }

        /// <summary>
        /// Scans parts from the newest (the base file, last in the list) back to the oldest.
        /// Example with ranges 1–5, 8–12 and base 15 on and timestamp 6: base and 8–12 start later,
        /// 1–5 ends earlier, so p moves up to 8–12. A timestamp after the base file's end gives
        /// false, and one before every part picks the oldest.
        /// </summary>
        private bool SeekFile(DateTime timeStamp)
        {
            RefreshArchiveUris();

            int p;
            for (p = archiveUris.Length - 1; p >= 0; p--)
            {
                bool candidateFound = false;

                DateTime start, end;

                if (archiveUris[p].Length == archiveUri.Length)
                    GetDateTimeFromFileData(archiveUris[p], out start, out end);
                else
                    GetDateTimeFromFileName(archiveUris[p], out start, out end);

                // A part without a time range holds no complete record, so the search moves on
                // to older parts.
                if (start == default(DateTime) && end == default(DateTime))
                    continue;

                if (start <= timeStamp && end >= timeStamp)
                    candidateFound = true;
                else if (end < timeStamp)
                {
                    if (p == archiveUris.Length - 1)
                        return false;

                    p++;
                    candidateFound = true;

                }
                else if (p == 0 && start > timeStamp)
                {
                    candidateFound = true;
                }

                if (candidateFound)
                {
                    // A part that fails to open is logged and the next newer one is tried.
                    for (int i = p; i < archiveUris.Length; i++)
                    {
                        try
                        {
                            ChangeFile(archiveUris[i]);
                            return true;
                        }
                        catch (Exception ex)
                        {
                            GaldaTiaInterface.CurrentInstance.Log(string.Format("Failed to load archive part '{0}': {1}", archiveUris[i], ex.Message), (int)GpLogLevel.LOG_WARNING);
                            continue;
                        }
                    }
                    return false;
                }
            }

            return false;
        }

        /// <summary>
        /// The new stream is opened before the old one is closed, so a failed open throws with the
        /// current file untouched. The parameter hides the field; SetStartEnd still compares
        /// against the base path.
        /// </summary>
        private void ChangeFile(string archiveUri)
        {
            lock (fsLock)
            {
                FileStream newFs = new FileStream(archiveUri, FileMode.Open, FileAccess.Read, FileShare.Read | FileShare.Write | FileShare.Delete);
                br.Close();
                fs.Close();
                fs.Dispose();
                fs = newFs;
                br = new BinaryReader(fs);
                RefreshPreHeader();
                fs.Position = preHeader.headerLength;
                SetStartEnd();
                currentPosition = fs.Position;
                currentData = null;
            }
        }

        /// <summary>
        /// Reads another file's range through its own stream, leaving the open one unmoved.
        /// </summary>
        private void GetDateTimeFromFileData(string fileName, out DateTime start, out DateTime end)
        {
            using (FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read | FileShare.Write | FileShare.Delete))
            {
                using (BinaryReader br = new BinaryReader(fs))
                {
                    if (fs.Length < ARCHIVE_DATA_OFFSET + 19)
                        end = start = default(DateTime);
                    else
                    {
                        fs.Position = ARCHIVE_DATA_OFFSET + 2;
                        start = DateTime.FromBinary(br.ReadInt64()).ToLocalTime();
                        fs.Position = fs.Length - 19 - (fs.Length - ARCHIVE_DATA_OFFSET) % 19 + 2;
                        end = DateTime.FromBinary(br.ReadInt64()).ToLocalTime();
                    }
                }
            }
        }

        private void GetDateTimeFromFileName(string fileName, out DateTime start, out DateTime end)
        {
            string strDates = fileName.Substring(archiveUri.Length - 3, fileName.Length - archiveUri.Length - 1);

            if (strDates.Length > FILE_DATETIME_FORMAT.Length * 2 + 1)
                strDates = strDates.Substring(0, strDates.Length - 4);

            try
            {
                start = DateTime.ParseExact(strDates.Split('_')[0], FILE_DATETIME_FORMAT, null).ToLocalTime();
                end = DateTime.ParseExact(strDates.Split('_')[1], FILE_DATETIME_FORMAT, null).ToLocalTime();
            }
            catch (Exception)
            {
                end = start = default(DateTime);
            }
        }

        /// <summary>
        /// True when any part holds at least one complete record after the header.
        /// </summary>
        private bool CheckForData()
        {
            RefreshArchiveUris();

            for (int i = 0; i < archiveUris.Length; i++)
            {
                FileInfo fileInfo = new FileInfo(archiveUris[i]);
                if (fileInfo.Length >= preHeader.headerLength + 19) return true;
            }

            return false;
        }

        private void RefreshArchiveUris()
        {
            // Replacing ".gdf" with "*.gdf" matches the base file and every name that extends it;
            // lower-casing lets them be compared with archiveUri.
            string[] uris = Directory.GetFiles(Path.GetDirectoryName(archiveUri), Path.GetFileName(archiveUri).Replace(".gdf", "*.gdf"));

            for (int i = 0; i < uris.Length; i++)
                uris[i] = uris[i].ToLower();

            Array.Sort(uris);

            // When the sort puts the base file first, it is rotated to the end so the list runs
            // from parts to base.
            if (uris[0] == archiveUri)
            {
                for (int i = 0; i < uris.Length - 1; i++)
                    uris[i] = uris[i + 1];

                uris[uris.Length - 1] = archiveUri;
            }

            archiveUris = uris;
        }

        /// <summary>
        /// Stops at the current file's first record and never steps back into an earlier part.
        /// </summary>
        public override bool MovePrevious()
        {
            lock (fsLock)
            {
                if (currentPosition == preHeader.headerLength)
                    return false;
                else
                {
                    currentPosition -= 19;
                    fs.Seek(currentPosition, SeekOrigin.Begin);
                    currentData = null;
                    return true;
                }
            }
        }

        public override bool MoveNext()
        {
            lock (fsLock)
            {
                // Only when no record has been loaded since the last move does it seek one record
                // ahead itself.
                if (currentData == null)
                    fs.Seek(currentPosition + 19, SeekOrigin.Begin);

                // Rolls over once fewer than two records' bytes remain from currentPosition.
                // Example: length 1000 and position 970, which is past 962.
                if (currentPosition > fs.Length - 19 * 2)
                {
                    if (!ChangeToNextFile())
                        return false;

                    currentPosition = fs.Position;
                    currentData = null;
                    return true;
                }
                else
                {
                    currentPosition += 19;
                    currentData = null;
                    return true;
                }
            }
        }

        /// <summary>
        /// From the base file there is no later part in the list, so it searches for the part
        /// covering one second after the current record, which needs a loaded record; from a part
        /// it opens later parts in order until one holds a record.
        /// </summary>
        private bool ChangeToNextFile()
        {
            string path = fs.Name.ToLower();
            if (path == archiveUri)
            {
                return currentData != null && SeekFile(currentData.timeStamp.AddSeconds(1));
            }

            RefreshArchiveUris();

            for (int i = 0; i < archiveUris.Length; i++)
            {
                if (path != archiveUris[i])
                    continue;

                for (int j = i + 1; j < archiveUris.Length; j++)
                {
                    try
                    {
                        ChangeFile(archiveUris[j]);
                        if (fs.Length >= preHeader.headerLength + 19)
                            return true;
                    }
                    catch (Exception ex)
                    {
                        GaldaTiaInterface.CurrentInstance.Log(string.Format("Failed to load archive part '{0}': {1}", archiveUris[j], ex.Message), (int)GpLogLevel.LOG_WARNING);
                        continue;
                    }
                }

                return false;
            }

            return false;
        }
    }
}
