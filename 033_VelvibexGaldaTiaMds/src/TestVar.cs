/*
 * Holds one boxed value, records the local time of each assignment and then raises ValueChanged.
 * Simulate starts a background thread that assigns a random double every half second until the
 * public stop flag is set.
 */
using System;

using System.Threading;
using System.Windows.Forms;
using Velvibex.GaldaTia.Mds.Common;

namespace Velvibex.GaldaTia.Mds
{
    public class TestVar
    {
        public event ValueChangedEventHandler ValueChanged;

        object value = 0.0;

        public object Value
        {
            get
            {
                return value;
            }
            set
            {
                this.value = value;
                lastUpdate = DateTime.Now;
                if (null != ValueChanged)
                    ValueChanged(this);
            }
        }

        DateTime lastUpdate;

        public DateTime LastUpdate
        {
            get { return lastUpdate; }
        }

        public bool stop = false;

        public void Simulate()
        {
            new Thread(delegate()
            {
                Thread.CurrentThread.IsBackground = true;

                Random rnd = new Random();

                while (!stop)
                {
                    // NextDouble lies in [0, 1), so each value falls in [0, 10); the setter runs
                    // on this worker thread, so ValueChanged handlers and the LastUpdate stamp run
                    // there too.
                    Value = 10.0 * rnd.NextDouble();

                    Thread.Sleep(500);
                }
            }).Start();
        }
    }
}
