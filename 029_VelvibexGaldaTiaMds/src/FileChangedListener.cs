/*
 * Polls a file's last write time on a timer and raises FileChanged when it differs from the last
 * value seen. The constructor stores a starting timestamp, and each tick refreshes, compares and
 * stores the new time before firing.
 */
using System;
using System.IO;
using System.Timers;

namespace Velvibex.GaldaTia.Mds
{
  /// <summary>
  /// Ueberwacht periodisch, ob eine Datei geaendert wurde.
  /// In diesem Fall erhaelt man eine Nachricht über den Event FileChanged.
  /// </summary>
  internal class FileChangedListener : IDisposable
  {
    private FileInfo fileInfo;
    private DateTime lastWriteTime;
    private Timer timer;

    internal FileChangedListener(String uri, Double interval)
    {
      timer = new Timer(interval);
      fileInfo = new FileInfo(uri);
      lastWriteTime = fileInfo.LastWriteTime;

      timer.Elapsed += (timer_Elapsed);
      timer.Start();
    }

    /// <summary>
    /// The interval is in milliseconds, so the default is 100 ms.
    /// </summary>
    internal FileChangedListener(String uri) : this(uri, 100)
    {
      
    }

    private void timer_Elapsed(Object sender, ElapsedEventArgs e)
    {
      // Without subscribers the stored time is not updated, so a change made meanwhile is reported
      // on the first tick after someone subscribes.
      if (FileChanged == null) return;

      // Refresh is required because FileInfo caches LastWriteTime; without it no change would ever
      // be seen.
      fileInfo.Refresh();
      
      if (lastWriteTime != fileInfo.LastWriteTime)
      {
        lastWriteTime = fileInfo.LastWriteTime;
        if(FileChanged != null) FileChanged(this, EventArgs.Empty);
      }
    }

    internal event EventHandler FileChanged;

    public void Dispose()
    {
      timer.Stop();
      timer.Elapsed -= (timer_Elapsed);

      timer.Dispose();
    }
  }
}
