/*
 * Polls a file's last write time on a System.Timers.Timer, every 100 ms unless another interval is
 * given, and raises FileChanged when it differs from the last seen value. Handlers run on the
 * timer's thread-pool threads. Dispose stops and releases the timer.
 */
using System;
using System.IO;
using System.Timers;

namespace Velvibex.GaldaTia.Mds
{
    internal class FileChangedListener : IDisposable
    {
        FileInfo fileInfo;
        DateTime lastWriteTime;
        Timer timer;
        internal event EventHandler FileChanged;

        internal FileChangedListener(string uri)
            : this(uri, 100)
        {
        }

        internal FileChangedListener(string uri, double interval)
        {
            timer = new Timer(interval);
            fileInfo = new FileInfo(uri);
            lastWriteTime = fileInfo.LastWriteTime;
            timer.Elapsed += timer_Elapsed;
            timer.Start();
        }

        void timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            // With no subscriber the stored time is not updated, so a change made meanwhile is
            // reported on the first tick after one subscribes.
            if (FileChanged == null)
                return;

            fileInfo.Refresh();
            if (lastWriteTime != fileInfo.LastWriteTime)
            {
                lastWriteTime = fileInfo.LastWriteTime;
                if (FileChanged != null)
                    FileChanged(this, EventArgs.Empty);
            }
        }

        #region IDisposable Members

        public void Dispose()
        {
            timer.Stop();
            timer.Elapsed -= timer_Elapsed;
            timer.Dispose();
        }

        #endregion
    }
}
