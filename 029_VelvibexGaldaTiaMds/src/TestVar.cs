/*
 * Holds a boxed value with the local time of its last assignment and raises ValueChanged on every
 * set; Simulate starts a background thread that assigns a random double in [0, 10) every 500 ms
 * until stop is set, so handlers then run on that thread.
 */
using System;
using System.Threading;

namespace Velvibex.GaldaTia.Mds
{
    public class TestVar
    {
        private DateTime lastUpdate;
        private  object value = 0d;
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
                // Copying the delegate first keeps a handler removed from another thread between
                // check and call from leaving it null.
                ValueChangedEventHandler handler = ValueChanged;
                if (handler != null) handler(this);
            }
        }

        public DateTime LastUpdate
        {
            get
            {
                return lastUpdate;
            }
        }

        public event ValueChangedEventHandler ValueChanged;
        public bool stop = false;
        public void Simulate()
        {
            new Thread(
              () =>
              {
                  Thread.CurrentThread.IsBackground = true;
                  Random r = new Random();
                  while (!stop)
                  {
                      Value = 10 * r.NextDouble();
                      Thread.Sleep(500);
                  }
              }
              ).Start();
        }
    }
}
