/*
 * Represents one step of a unit as the list of its events. The caller supplies the start time,
 * while the end time, step number and phase are taken from the last event. The step's manual
 * operations are the parent unit's operations timed after StartTime and up to EndTime, filtered on
 * first read and then cached. HasManualOp also returns true when any event's InfoID differs from
 * 1.
 */
using System;
using System.Collections.Generic;
using SeldaRio.BatchXpert.DataBase.ManualOperations;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchReport
{
    [ComVisible(true)]
    public class UnitStep
    {
        private Unit _Parent;
        private DateTime _StartTime;
        private IList<UnitEvent> _Events;
        private UnitEvent _LastEvent;
        private IList<ManOpEvent> _ManualOperations = null;

        public Unit Parent
        {
            get { return _Parent; }
        }
        public string Name
        {
            get
            {
                // For example "3 [12]-Heat  (end time - 00:05:00)  " followed by the last event's
                // Info.
                return StepNo + " [" + PhaseNo + "]-" + PhaseName + "  (" + EndTime.ToString() + " - " + Duration.ToString() + ")  " + LastEvent.Info;
            }
        }
        public DateTime StartTime
        {
            get { return _StartTime; }
        }
        public DateTime EndTime
        {
            get { return LastEvent.Time; }
        }
        public TimeSpan Duration
        {
            get
            {
                // This is negative if the last event is earlier than the given start time.
                return EndTime.Subtract(StartTime);
            }
        }
        public int StepNo
        {
            get { return LastEvent.StepNo; }
        }
        public int PhaseNo
        {
            get { return LastEvent.PhaseNo; }
        }
        public string PhaseName
        {
            get { return LastEvent.PhaseName; }
        }
        public IList<UnitEvent> Events
        {
            get { return _Events; }
        }
        public UnitEvent LastEvent
        {
            get { return _LastEvent; }
        }
        public IList<ManOpEvent> ManualOperations
        {
            get
            {
                if (_ManualOperations == null)
                    return GetUnitManualOperations();
                else
                    return _ManualOperations;
            }
        }
        internal UnitStep(IList<UnitEvent> Events, DateTime StartTime, Unit Parent)
        {
            _StartTime = StartTime;
            _Events = Events;
            // Events must hold at least one entry; an empty list makes this index -1 and throws.
            _LastEvent = Events[Events.Count - 1];
            _Parent = Parent;
        }

        public override string ToString()
        {
            return Name;
        }
        private IList<ManOpEvent> GetUnitManualOperations()
        {
            List<ManOpEvent> m = new List<ManOpEvent>();
            foreach (ManOpEvent op in Parent.ManualOperations)
            {
                // The window is open at the start and closed at the end, so an operation stamped
                // exactly at StartTime is left out and one at EndTime is included.
                if (DateTime.Compare(op.Time, StartTime) > 0 && DateTime.Compare(op.Time, EndTime) <= 0)
                {
                    m.Add(op);
                }
            }
            // The filtered list is cached; later operations added to the parent no longer show up
            // here.
            _ManualOperations = m;
            return m;
        }
        public bool HasManualOp()
        {
            if (this.ManualOperations.Count > 0)
            {
                return true;
            }
            else
            {
                // Reached only when no manual operation falls in the window; any event whose
                // InfoID is not 1 still counts.
                foreach (UnitEvent Event in Events)
                {
                    if (Event.InfoID != 1)
                    {
                        return true;
                    }
                }
                return false;
            }
        }
    }
}
