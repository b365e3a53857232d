/*
 * Supplies live values for chart series, combining values pushed by the server with a polling
 * thread. Each Variable subscribes to one server item; for recorded asynchronous variables it
 * forwards every change through its Value event to var_Value and on to NewValue. A background
 * thread started by Start also samples every recorded variable whose first server event has
 * arrived, whenever that variable's sample interval has elapsed, and raises NewValue with the
 * current preprocessed value. Start, Run and TryFinishRun share the volatile stop and running
 * flags under runningLock, so a Start issued while the thread is winding down revives it instead
 * of creating a second thread.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Velvibex.CommonTypes;
using Velvibex.GaldaTia.GpClientIntf;
using Velvibex.GaldaTia.Ms.Common;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Tools;
using Velvibex.GaldaTia.Types;

namespace Velvibex.GaldaTia.Mds
{
    /// <summary>
    /// Periodically retrieves values from the server.
    /// </summary>
    class CurrentDataProvider : IDisposable
    {

        #region class Variable
        /// <summary>
        /// Wraps one server item for one chart series. The constructor subscribes to the item, so
        /// each instance must be disposed to drop that subscription.
        /// </summary>
        internal class Variable : IDisposable
        {
            internal VariableInfo VarInfo { get; private set; }
            internal ValueItem ValueItem { get; private set; }
            internal int SeriesIndex { get; private set; }
            /// <summary>
            /// Time of the last sample raised for this variable; written by OnValue and by the
            /// polling thread, which compares it with SampleInterval to decide when the next sample
            /// is due.
            /// </summary>
            internal DateTime LastUpdate { get; set; }
            /// <summary>
            /// Set by the first value or error event, even one without a value; until then the
            /// polling thread skips this variable.
            /// </summary>
            internal bool IsInitialized { get; private set; }
            internal event EventHandler<CurrentValueEventArgs> Value;

            /// <summary>
            /// Null until a usable value has arrived, while the item is invalid, or when its value
            /// is null. Otherwise the compiled expression is applied if there is one: integer
            /// division by zero yields int.MaxValue, and any other exception is logged and the raw
            /// value is returned.
            /// </summary>
            internal object PreprocessedValue
            {
                get
                {
                    if (isFirstValue || ValueItem.State.HasFlag(ItemState.Invalid) || ValueItem.Value == null)
                    {
                        return null;
                    }

                    if (preprocessValue != null)
                    {
                        try
                        {
                            return preprocessValue(ValueItem.Value);
                        }
                        catch (DivideByZeroException)
                        {
                            return int.MaxValue;
                        }
                        catch (Exception)
                        {
                            string text = "Exception while preprocessing value.";
                            GaldaTiaInterface.CurrentInstance.Log(text, GpMessageLevels.Error);
                        }
                    }

                    return ValueItem.Value;
                }
            }
            /// <summary>
            /// Cleared by the first event that carries a value, and that same event compiles the
            /// preprocessing expression.
            /// </summary>
            private bool isFirstValue = true;
            private Func<object, object> preprocessValue;

            internal Variable(VariableInfo varInfo, int seriesIndex)
            {
                VarInfo = varInfo;
                SeriesIndex = seriesIndex;

                ValueItem = GaldaTiaInterface.CurrentInstance.GetItemByNameGp(varInfo.GpName);
                ValueItem.OnValue += new EventHandler(valueItem_OnValue);
                ValueItem.OnError += new EventHandler(valueItem_OnError);
                // Errors on the item's group are routed to the same handler as item errors, so
                // both produce an empty sample.
                ValueItem.Group.OnError += new EventHandler(valueItem_OnError);
                ValueItem.Mode = ItemMode.SubOnChange | ItemMode.WantOnChange;
            }


            /// <summary>
            /// Runs once, with the type taken from the first value. An int or double value gets the
            /// expression compiled as a lambda over the parameter x; for example, "x / 10" applied
            /// to the int 57 gives 5. Other types are logged and left unprocessed. A parse failure
            /// throws out of valueItem_OnValue after isFirstValue is already cleared, so
            /// compilation is not retried.
            /// </summary>
            private void InitPreprocessing()
            {
                preprocessValue = null;
                if (VarInfo.PreprocessingExpression == "")
                {
                    return;
                }

                var valType = ValueItem.Value.GetType();

                if (valType == typeof(int))
                {
                    var expr = (Func<int, int>)System.Linq.Dynamic.DynamicExpression.ParseLambda(
                        new[] { System.Linq.Expressions.Expression.Parameter(typeof(int), "x") },
                        typeof(int),
                        VarInfo.PreprocessingExpression).Compile();

                    preprocessValue = (obj) => expr((int)obj);
                }
                else if (valType == typeof(double))
                {
                    var expr = (Func<double, double>)System.Linq.Dynamic.DynamicExpression.ParseLambda(
                        new[] { System.Linq.Expressions.Expression.Parameter(typeof(double), "x") },
                        typeof(double),
                        VarInfo.PreprocessingExpression).Compile();

                    preprocessValue = (obj) => expr((double)obj);
                }
                else
                {
                    GaldaTiaInterface.CurrentInstance.Log("InitPreprocessing - Unsupported data type: " + valType.Name, GpMessageLevels.Error);
                }
            }


            /// <summary>
            /// Marks the variable initialized even when the event carries no value, so the polling
            /// thread may then sample it and get null.
            /// </summary>
            private void valueItem_OnValue(object sender, EventArgs e)
            {
                IsInitialized = true;

                if (ValueItem.State == ItemState.NoValue || !ValueItem.State.HasFlag(ItemState.ContainsValue) || ValueItem.Value == null)
                {
                    return;
                }

                if (isFirstValue)
                {
                    isFirstValue = false;
                    InitPreprocessing();
                }
                OnValue(false);
            }

            /// <summary>
            /// An error becomes a sample with a null value stamped with the current time.
            /// </summary>
            private void valueItem_OnError(object sender, EventArgs e)
            {
                IsInitialized = true;
                OnValue(true);
            }

            /// <summary>
            /// Only recorded asynchronous variables with a subscriber raise here; for the others,
            /// samples come only from the polling thread.
            /// </summary>
            private void OnValue(bool error)
            {
                if (Value != null && VarInfo.Record && VarInfo.SampleMode == SampleMode.Asynchronous)
                {
                    object value = null;

                    if (error || ValueItem.State.HasFlag(ItemState.Invalid))
                    {
                        LastUpdate = DateTime.Now;
                    }
                    else
                    {
                        LastUpdate = ValueItem.LastChange;
                        value = PreprocessedValue;
                    }

                    if (Value != null)
                    {
                        Value(this, new CurrentValueEventArgs(SeriesIndex, LastUpdate, value));
                    }
                }
            }

            /// <summary>
            /// Removing new delegate instances works because delegates to the same method and
            /// target compare equal.
            /// </summary>
            public void Dispose()
            {
                if (ValueItem == null)
                {
                    return;
                }

                ValueItem.Mode = ItemMode.NosubOnChange;
                ValueItem.OnValue -= new EventHandler(valueItem_OnValue);
                ValueItem.OnError -= new EventHandler(valueItem_OnError);
                ValueItem.Group.OnError -= new EventHandler(valueItem_OnError);
            }
        }
        #endregion

        #region Private fields
        private Steema.TeeChart.TChart tChart;
        /// <summary>
        /// stop and running are written by the caller of Start and Stop and read by the runner
        /// thread; they are volatile so each side sees the other's writes.
        /// </summary>
        private volatile bool stop;
        private volatile bool running;
        #endregion

        #region Internal events
        internal event EventHandler<CurrentValueEventArgs> NewValue;
        #endregion

        #region Internal properties
        internal List<Variable> Variables
        {
            get
            {
                return vars;
            }
        }
        #endregion

        #region Private properties
        private List<Variable> vars = new List<Variable>(10);
        #endregion

        #region Locks
        private readonly object runningLock = new object();
        #endregion


        public CurrentDataProvider(
            Steema.TeeChart.TChart tChart,
            List<VariableInfo> varInfos)
        {
            this.tChart = tChart;

            // Check what variables are not added yet and create variable objects for them.
            for (int ix = 0; ix < varInfos.Count; ix++)
            {
                bool isAdded = false;
                // vars is empty when the constructor starts, so this check only catches repeated
                // Guids within varInfos; the first occurrence wins.
                foreach (var v in vars)
                {
                    if (v.VarInfo.Guid == varInfos[ix].Guid)
                    {
                        isAdded = true;
                        break;
                    }
                }

                if (!isAdded)
                {
                    var var = new Variable(varInfos[ix], varInfos[ix].SeriesIndex);
                    // Only asynchronous variables are hooked to var_Value; the others reach
                    // NewValue only through Run.
                    if (varInfos[ix].SampleMode == SampleMode.Asynchronous)
                    {
                        var.Value += new EventHandler<CurrentValueEventArgs>(var_Value);
                    }

                    vars.Add(var);
                }
            }
        }

        /// <summary>
        /// Called when a variable has been updated.
        /// </summary>
        private void var_Value(object sender, CurrentValueEventArgs e)
        {
            // Values pushed while the provider is stopped are dropped.
            if (stop)
            {
                return;
            }

            OnNewValue(e);
        }


        internal void Start()
        {
            lock (runningLock)
            {
                // The runner thread has not yet passed TryFinishRun, so clearing stop makes it
                // continue instead of exiting.
                if (running)
                {
                    // The runner thread is still active, so it keeps sampling.
                    stop = false;
                    return;
                }
                else
                {
                    running = true;
                }
            }

            Thread runnerThread = new Thread(Run);
            // stop is cleared before the thread starts, so Run's first loop check sees false.
            stop = false;
            runnerThread.IsBackground = true;
            runnerThread.Start();
        }


        /// <summary>
        /// Handlers run on the thread that produced the value: either the server's event thread or
        /// the runner thread.
        /// </summary>
        private void OnNewValue(CurrentValueEventArgs e)
        {
            if (NewValue != null)
            {
                NewValue(this, e);
            }
        }


        /// <summary>
        /// Gets executed on its own thread.
        /// </summary>
        private void Run()
        {
            // Once stop is seen, TryFinishRun re-checks it under runningLock. If Start cleared it
            // in the meantime, the loop goes on; otherwise running is cleared and the thread ends.
            while (!stop || !TryFinishRun())
            {
                DateTime now = DateTime.Now;
                int minDistance = int.MaxValue;

                foreach (var v in vars)
                {
                    if (v.VarInfo.Record && v.IsInitialized)
                    {
                        // Due time is checked against a fresh clock reading, while the sleep
                        // calculation below uses the loop's start time.
                        if (DateTime.Now - v.LastUpdate >= v.VarInfo.SampleInterval)
                        {
                            try
                            {
                                object value = null;
                                // LastUpdate is advanced before the value is read, so the next
                                // sample is scheduled one interval later even if reading fails.
                                v.LastUpdate = DateTime.Now;
                                if (!v.ValueItem.State.HasFlag(ItemState.Invalid))
                                {
                                    value = v.PreprocessedValue;
                                }
                                OnNewValue(new CurrentValueEventArgs(v.SeriesIndex, v.LastUpdate, value));
                            }
                            catch (System.Runtime.InteropServices.COMException)
                            {
                                // Do nothing.
                                continue;
                            }
                            catch (System.Runtime.InteropServices.InvalidComObjectException)
                            {
                                // break leaves the foreach, not the while loop, so the thread
                                // still sleeps and tries again in the next round.
                                break;
                            }
                        }

                        // Milliseconds until this variable is due again. For example, with
                        // LastUpdate at 10:00:00.000, a 1 s interval and now at 10:00:00.300, this
                        // gives 700.
                        if ((int)(v.LastUpdate + v.VarInfo.SampleInterval - now).TotalMilliseconds < minDistance)
                        {
                            minDistance = (int)(v.LastUpdate + v.VarInfo.SampleInterval - now).TotalMilliseconds;
                        }
                    }
                }

                // Also taken when no variable is eligible and minDistance is still int.MaxValue,
                // so the loop wakes every 2 seconds at most.
                if (minDistance >= 2000)
                {
                    Thread.Sleep(2000);
                }
                else
                {
                    // Subtracts the time spent in the loop: with 700 ms due and 30 ms elapsed, the
                    // thread sleeps 670 ms.
                    minDistance += (int)(now - DateTime.Now).TotalMilliseconds;

                    if (minDistance > 0)
                    {
                        Thread.Sleep(minDistance);
                    }
                    else
                    {
                        // A due time already passed only yields the thread before the next round.
                        Thread.Sleep(0);
                    }
                }
            }

            // running is cleared in TryFinishRun once the loop ends. Until then, Start returns
            // without starting a thread.
        }

        /// <summary>
        /// Clears running only if stop is still set while runningLock is held, which pairs with the
        /// check in Start so no Start call is lost.
        /// </summary>
        private bool TryFinishRun()
        {
            lock (runningLock)
            {
                if (!stop)
                {
                    return false;
                }

                running = false;
                return true;
            }
        }


        /// <summary>
        /// Only sets the flag; the runner thread exits after its current sleep, which lasts at most
        /// 2 seconds.
        /// </summary>
        internal void Stop()
        {
            stop = true;
        }

        /// <summary>
        /// Stops sampling, then detaches the handler and releases the server subscription of each
        /// variable.
        /// </summary>
        public void Dispose()
        {
            Stop();

            foreach (var v in vars)
            {
                v.Value -= var_Value;
                v.Dispose();
            }
        }
    }
}
