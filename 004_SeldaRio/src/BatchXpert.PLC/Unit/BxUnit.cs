using System;
using System.ComponentModel;
using System.Threading;
using SeldaRio.Logging;
using SeldaRio.PLC.S7;

namespace SeldaRio.BatchXpert.PLC.Unit
{
    /// <summary>
    /// The state of a unit as its PLC holds it (record of the unit in DB26, see ControlModules/CMBase.cs).
    /// </summary>
    public class UnitState
    {
        public bool Run { get; internal set; }
        public bool Pause { get; internal set; }
        public bool Hold { get; internal set; }
        public int ProgNo { get; internal set; }
        public int StepNo { get; internal set; }
        public bool GeneralAlarm { get; internal set; }
    }

    /// <summary>
    /// A unit of a PLC, read once (RefreshUnitState) or cyclically (BeginCyclicUnitStatusRefresh). The cyclic refresh
    /// raises UnitStateChanged, on its own thread, for each property of UnitState that differs from what it reported
    /// before (the first cycle reports them all).
    /// </summary>
    public class BxUnit
    {
        private const int RefreshInterval = 1000;

        private readonly Logger Log = new Logger("BxUnit");
        private readonly BxPlcConnection _Plc;
        private readonly int _Unit;
        private readonly ControlModules.BxUnit _Module;
        private readonly UnitState _UnitState = new UnitState();
        private readonly object _RefreshLock = new object();
        private UnitState _Reported;
        private Timer _Timer;

        public event PropertyChangedEventHandler UnitStateChanged;

        public BxUnit(BxPlcConnection Plc, int Unit)
        {
            _Plc = Plc;
            _Unit = Unit;
            _Module = new ControlModules.BxUnit(Unit, Plc.PLCNo);
        }

        public BxPlcConnection Plc
        {
            get { return _Plc; }
        }

        /// <summary>The number of the unit in its PLC.</summary>
        public int Unit
        {
            get { return _Unit; }
        }

        public UnitState UnitState
        {
            get { return _UnitState; }
        }

        /// <summary>Reads the unit's state from the PLC.</summary>
        public void RefreshUnitState()
        {
            lock (_RefreshLock)
            {
                _Plc.LoadValueList(_Module.GetValueList());
                _UnitState.Run = Convert.ToBoolean(_Module.Tags["Run"].Value);
                _UnitState.Pause = Convert.ToBoolean(_Module.Tags["Pause"].Value);
                _UnitState.Hold = Convert.ToBoolean(_Module.Tags["Hold"].Value);
                _UnitState.ProgNo = Convert.ToInt32(_Module.Tags["ProgNo"].Value);
                _UnitState.StepNo = Convert.ToInt32(_Module.Tags["StepNo"].Value);
                _UnitState.GeneralAlarm = _Module.GAl;
            }
        }

        /// <summary>Reads the state every second from now on, the first time after a second.</summary>
        public void BeginCyclicUnitStatusRefresh()
        {
            if (_Timer == null)
            {
                _Timer = new Timer(OnTimer, null, RefreshInterval, RefreshInterval);
            }
        }

        /// <summary>Stops the cyclic refresh; a cycle that is running ends as it is.</summary>
        public void EndCyclicUnitStatusRefresh()
        {
            Timer timer = _Timer;
            _Timer = null;
            if (timer != null)
            {
                timer.Dispose();
            }
        }

        private void OnTimer(object state)
        {
            // A cycle that is still running (slow PLC, a handler waiting for its window) makes the next one pass.
            Timer timer = _Timer;
            if (timer == null || !Monitor.TryEnter(timer))
            {
                return;
            }
            try
            {
                RefreshUnitState();
                UnitState reported = _Reported ?? new UnitState { ProgNo = -1, StepNo = -1 };
                _Reported = new UnitState
                {
                    Run = _UnitState.Run,
                    Pause = _UnitState.Pause,
                    Hold = _UnitState.Hold,
                    ProgNo = _UnitState.ProgNo,
                    StepNo = _UnitState.StepNo,
                    GeneralAlarm = _UnitState.GeneralAlarm
                };
                bool first = reported.StepNo < 0;
                if (reported.ProgNo != _Reported.ProgNo) OnUnitStateChanged("ProgNo");
                if (reported.StepNo != _Reported.StepNo) OnUnitStateChanged("StepNo");
                if (first || reported.Run != _Reported.Run) OnUnitStateChanged("Run");
                if (first || reported.Pause != _Reported.Pause) OnUnitStateChanged("Pause");
                if (first || reported.Hold != _Reported.Hold) OnUnitStateChanged("Hold");
                if (first || reported.GeneralAlarm != _Reported.GeneralAlarm) OnUnitStateChanged("GeneralAlarm");
            }
            catch (Exception ex)
            {
                Log.Error(String.Format("Refreshing unit {0} of PLC {1} failed: {2}", _Unit, _Plc.PLCNo, ex.Message));
            }
            finally
            {
                Monitor.Exit(timer);
            }
        }

        private void OnUnitStateChanged(string PropertyName)
        {
            PropertyChangedEventHandler handler = UnitStateChanged;
            if (handler != null)
            {
                handler(this, new PropertyChangedEventArgs(PropertyName));
            }
        }
    }
}
