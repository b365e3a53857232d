/*
 * Answers report-style questions about one production batch: it picks units by class number, reads
 * their events, parameters and step timings, flags manual operations, and lists or totals the
 * material transfers into and out of the batch. Every query reads the current Batch, so Batch, or
 * Prid (which loads a batch through the BDE), must be set before any query is made. Unit lookups
 * all go through Units(int[]), and the event, parameter and timing methods build on it. The
 * transfer queries share one trace that is loaded on first use and then kept. Lookups that find
 * nothing throw KeyNotFoundException instead of returning null.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// Exposed to COM as a component, so scripting hosts can create it with the parameterless
    /// constructor, set BDE and Prid, and then call the query methods.
    /// </summary>
    [ComVisible(true)]
    public class BatchSumReader : Component
    {
        /// <summary>
        /// The batch that every query reads; it stays null until it is set directly, through Prid,
        /// or by the batch constructor.
        /// </summary>
        private BatchReport.Batch _Batch;
        public BatchReport.Batch Batch { get { return _Batch; } set { _Batch = value; } }
        /// <summary>
        /// The getter returns 0 when no batch is loaded. The setter replaces the whole batch by
        /// loading it through the current _BDE, so set BDE before Prid if a different connection is
        /// needed. Setting Prid does not reset the cached transfer trace.
        /// </summary>
        public int Prid { get { return _Batch == null ? 0:_Batch.Prid; } set { _Batch = SeldaRio.BatchXpert.DataBase.BatchReport.Batch.GetBatch(_BDE, value); } }

        /// <summary>
        /// Database access object passed to BatchReport.Batch.GetBatch when the batch is loaded by
        /// Prid.
        /// </summary>
        private BDE _BDE;
        public BDE BDE {get  {  return _BDE;} set {_BDE = value; }}

        


        /// <summary>
        /// Starts with no batch and its own new BDE, so the caller still has to assign Batch or
        /// Prid before querying.
        /// </summary>
        public BatchSumReader()
        {
            _Batch = null;
            _BDE = new BDE();
        }

        /// <summary>
        /// Takes the BDE from the batch's parent, so the batch must be non-null and have a Parent;
        /// otherwise construction fails with NullReferenceException.
        /// </summary>
        public BatchSumReader(SeldaRio.BatchXpert.DataBase.BatchReport.Batch Batch)
        {
            _Batch = Batch;
            _BDE = _Batch.Parent.BDE;
        }


        /// <summary>
        /// Linear membership test over the requested class numbers; an empty array matches nothing.
        /// </summary>
        private bool isInArray(int value, int[] values)
        {
            foreach (int value2 in values)
            {
                if ( value2 == value ) {
                    return true;
                }
            }
            return false;
        }


        /// <summary>
        /// Single-class shortcut used by the event, parameter and timing methods; it inherits the
        /// aborted-unit preference and the KeyNotFoundException from Units.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Unit(int ClassNo)
        {
            return Units( new int[] { ClassNo });
        }
        /// <summary>
        /// Picks one unit among all units whose ClassNo is in the list. The first match is kept. If
        /// that first match was aborted, the first later match that was not aborted is returned at
        /// once. Otherwise the first match is returned. Example: matching units A (aborted), B
        /// (aborted), C (not aborted) in that order gives C, while A (not aborted) followed by B
        /// gives A.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Units(int[] ClassNo)
        {
            
            SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit = null;
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit2 in this._Batch.Units)
            {
                if ( isInArray(unit2.ClassNo, ClassNo) ) 
                {
                    if ( unit == null)
                    {
                        unit = unit2;
                    }
                    else 
                    {
                        // The comparison is always against the first match, because unit is never
                        // replaced once it is set.
                        if (unit.WasAborted() && !(unit2.WasAborted()))
                        {
                            return unit2;
                        }
                    }
                }
                
            }

            if (unit != null)
            {
                return unit;
            }
            else
            {
                // Reached when no unit carries any of the requested class numbers, including when
                // the array is empty.
                throw new KeyNotFoundException("The Class Number could not be found");
            }
        }


        /// <summary>
        /// The fixed-arity Units and Classes overloads only pack their arguments into an array, so
        /// callers such as COM clients do not have to build one; all of them resolve exactly like
        /// Units(int[]).
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Units(int a, int b)
        {
            return Units(new int[]{ a, b  });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Units(int a, int b, int c)
        {
            return Units(new int[] { a, b, c });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Units(int a, int b, int c, int d)
        {
            return Units(new int[] { a, b, c, d });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Units(int a, int b, int c, int d, int e )
        {
            return Units(new int[] { a, b, c, d, e });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Class(int ClassNo)
        {
            return Units(new int[] { ClassNo });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Classes(int a, int b  )
        {
            return Units(new int[] { a, b  });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Classes(int a, int b, int c) 
        {
            return Units(new int[] { a, b, c });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Classes(int a, int b, int c, int d)
        {
            return Units(new int[] { a, b, c, d });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Classes(int a, int b, int c, int d, int e)
        {
            return Units(new int[] { a, b, c, d, e });
        }
        public SeldaRio.BatchXpert.DataBase.BatchReport.Unit Classes(int[] ClassNo)
        {
            return Units(ClassNo );
        }


        /// <summary>
        /// True if any unit of the batch has an event with InfoID other than 1. Each unit is
        /// resolved again by its ClassNo, so when units share a class number the one chosen by
        /// Units is checked, not necessarily the unit being iterated.
        /// </summary>
        public bool HasManualOp()
        {
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit in this.Batch.Units)
            {
                if (HasManualOp(unit.ClassNo ) ) 
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Looks at every event of the resolved unit and returns true at the first one whose InfoID
        /// is not 1; a unit with no events gives false.
        /// </summary>
        public bool HasManualOp(int ClassNo)
        {
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent unitEvent in Unit(ClassNo).Events )
            {
                if (unitEvent.InfoID != 1)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Checks each step of the unit whose StepNo matches and delegates the decision to
        /// UnitStep.HasManualOp. Several steps with the same number are all checked, and false is
        /// returned when none match.
        /// </summary>
        public bool HasManualOp(int ClassNo,int StepNo)
        {
            SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit = Unit(ClassNo);
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitStep unitStep in unit.Steps)
            {
                if ( unitStep.StepNo == StepNo)
                {
                    if (unitStep.HasManualOp() )
                    {
                        return true;
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Same InfoID test as the class overload, limited to events whose StepNo lies in the
        /// inclusive range StepNoFrom to StepNoTo; an inverted range matches nothing and gives
        /// false.
        /// </summary>
        public bool HasManualOp(int ClassNo, int StepNoFrom, int StepNoTo)
        {
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent unitEvent in Unit(ClassNo).Events)
            {
                if (unitEvent.StepNo >= StepNoFrom && unitEvent.StepNo <= StepNoTo )
                {
                    if (unitEvent.InfoID != 1)
                    {
                        return true;
                    }
                }
            }
            return false;
        }


        /// <summary>
        /// Resolves to the last matching event, while PhaseEvent below resolves to the first one.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent StepEvent(int ClassNo, int StepNo, int PhaseNo)
        {
            return LastStepEvent(ClassNo, StepNo, PhaseNo);
        }

        /// <summary>
        /// Returns the earliest event in list order that has both the given step and phase numbers.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent FirstStepEvent(int ClassNo, int StepNo, int PhaseNo)
        {
            SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit = Unit(ClassNo);
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent unitEvent in unit.Events)
            {
                if (unitEvent.StepNo == StepNo && unitEvent.PhaseNo == PhaseNo)
                {
                    return unitEvent;
                }

            }

            throw new KeyNotFoundException("The Step event could not be found");    
        }
        /// <summary>
        /// Scans the whole event list and keeps overwriting the candidate, so the latest matching
        /// event in list order wins. Example: matches at positions 2 and 7 return the event at 7.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent LastStepEvent(int ClassNo, int StepNo, int PhaseNo)
        {
            SeldaRio.BatchXpert.DataBase.BatchReport.Unit _unit = Unit(ClassNo);
            SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent event_ = null;
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent unitEvent in _unit.Events  )
            {
                if (unitEvent.StepNo == StepNo && unitEvent.PhaseNo == PhaseNo)
                {
                    event_ = unitEvent;
                }
            }


            if ( event_ == null)
            {
                throw new KeyNotFoundException("The Step event could not be found");
            }

            return event_;
        }

        /// <summary>
        /// Resolves to the first matching event, while StepEvent above resolves to the last one.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent PhaseEvent(int ClassNo, int PhaseNo)
        {
            return FirstPhaseEvent (ClassNo, PhaseNo);
        }

        /// <summary>
        /// Matches on phase number alone, so the first event with that phase is returned whatever
        /// its step.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent FirstPhaseEvent(int ClassNo, int PhaseNo)
        {
            SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit = Unit(ClassNo);
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent unitEvent in unit.Events)
            {
                if (unitEvent.PhaseNo == PhaseNo)
                {
                    return unitEvent;
                }

            }

            throw new KeyNotFoundException("The Step event could not be found");
        }
        /// <summary>
        /// Like LastStepEvent but ignoring the step number: the last event in list order that has
        /// the phase wins.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent LastPhaseEvent(int ClassNo,  int PhaseNo)
        {
            SeldaRio.BatchXpert.DataBase.BatchReport.Unit _unit = Unit(ClassNo);
            SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent event_ = null;
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent unitEvent in _unit.Events)
            {
                if (unitEvent.PhaseNo == PhaseNo)
                {
                    event_ = unitEvent;
                }
            }


            if (event_ == null)
            {
                throw new KeyNotFoundException("The Step event could not be found");
            }

            return event_;
        }

        /// <summary>
        /// Reads the parameter from the last event of the given step and phase, so values recorded
        /// by earlier repeats of the step are not seen. The first parameter with a matching No is
        /// taken; a missing event or parameter throws KeyNotFoundException.
        /// </summary>
        public SeldaRio.BatchXpert.DataBase.BatchReport.UnitParameter Parameter(int ClassNo, int StepNo, int PhaseNo, int ParameterNo)
        {
            SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent _event = LastStepEvent(ClassNo, StepNo, PhaseNo);
            SeldaRio.BatchXpert.DataBase.BatchReport.UnitParameter param = null;
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitParameter param2 in _event.Parameters)
            {
                if (param2.No == ParameterNo)
                {
                    param = param2;
                    break;
                }
            }

            if (param == null)
            {
                throw new KeyNotFoundException("Parameter could not be found");
            }

            return param;
        }

        /// <summary>
        /// Scans the batch's units directly and returns the TotalTime of the first unit with this
        /// ClassNo, without the aborted-unit preference that Unit applies.
        /// </summary>
        public System.TimeSpan TotalTimeOfUnit(int ClassNo)
        {
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit in this._Batch.Units)
            {
                if (unit.ClassNo == ClassNo)
                {
                    return unit.TotalTime;
                }
                
            }

            throw new KeyNotFoundException("The Class Number could not be found");
        }
        /// <summary>
        /// Measures from the end of the event before the step to the last event of the step with
        /// the given step and phase numbers.
        /// </summary>
        public System.TimeSpan TotalTimeOfStep(int ClassNo, int StepNo, int PhaseNo)
        {
            SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit = Unit(ClassNo);
            List<SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent> events = new List<SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent>();
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent unitEvent in unit.Events)
            {
                if (unitEvent.StepNo == StepNo && unitEvent.PhaseNo == PhaseNo)
                {
                    events.Add(unitEvent);
                }

            }
            if (events.Count == 0)
            {
                throw new KeyNotFoundException("Step could not be found");
            }

            DateTime startTime;
            // Step 1 is timed from the unit's own Time, with no preceding event used.
            if (StepNo == 1)
            {
                startTime = unit.Time;
            }
            else
            {

                // The start is the time of the event just before the first matching one. Example:
                // with matches at indexes 3 and 4, the start is Events[2].Time and the end is
                // Events[4].Time. When the first match is at index 0 or 1, the unit's Time is used
                // instead.
                int _ind = unit.Events.IndexOf(events[0]);

                if (_ind > 1)
                {
                    startTime = unit.Events[_ind-1].Time;
                }else 
                {
                    startTime = unit.Time;
                }
            }


            // Events are assumed to be in time order; if the end came before the start, Subtract
            // would give a negative TimeSpan.
            DateTime endTime = events[events.Count - 1].Time ;

            TimeSpan _timeSpan = endTime.Subtract(startTime);
            
            return  _timeSpan;

        }
        /// <summary>
        /// Same start and end rules as TotalTimeOfStep, but it takes every event whose StepNo lies
        /// in the inclusive range, from any phase, so the span runs from before the first step in
        /// range to its last event in list order.
        /// </summary>
        public System.TimeSpan TotalTimeOfSteps(int ClassNo, int StepFrom, int StepTo)
        {
            SeldaRio.BatchXpert.DataBase.BatchReport.Unit unit = Unit(ClassNo);
            List<SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent> events = new List<SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent>();
            foreach (SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent unitEvent in unit.Events)
            {
                if (unitEvent.StepNo >= StepFrom &&  unitEvent.StepNo <= StepTo)
                {
                    events.Add(unitEvent);
                }

            }
            if (events.Count == 0)
            {
                throw new KeyNotFoundException("Step could not be found");
            }

            DateTime startTime;
            // Only a range that starts at step 1 is timed from the unit's Time; other ranges use
            // the event before the first match, or the unit's Time when that match is at index 0
            // or 1.
            if (StepFrom == 1)
            {
                startTime = unit.Time;
            }
            else
            {

                int _ind = unit.Events.IndexOf(events[0]);

                if (_ind > 1)
                {
                    startTime = unit.Events[_ind - 1].Time;
                }
                else
                {
                    startTime = unit.Time;
                }
            }


            DateTime endTime = events[events.Count-1].Time ;
            
            TimeSpan _timeSpan = endTime.Subtract(startTime);

            return _timeSpan;

        }

        /// <summary>
        /// Loads the trace for the current batch on first access and keeps it. Later changes to
        /// Batch or Prid do not reload it, so the transfer queries keep reporting the batch that
        /// was current at first use.
        /// </summary>
        private SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTracing BatchTracing
        {
            get
            {
                if ( _BatchTracing == null)
                {
                    BatchTraceReader batchTrace = new BatchTraceReader();
                    this._BatchTracing = batchTrace.GetBatchTraceForBatch(this.Batch);
                }
                return this._BatchTracing;
            }
        }

        /// <summary>
        /// Cache behind the BatchTracing property; it is null until the first transfer query runs.
        /// </summary>
        private SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTracing _BatchTracing;

        /// <summary>
        /// All transfers whose destination is this batch, whether they come from another batch or
        /// not; it is the union of InboundBatches and ConsumedMaterials.
        /// </summary>
        public List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> InboundTransfers()
        {

            List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                // Transfers with no destination batch are skipped before reading Prid, which would
                // otherwise throw.
                if (transfer.DestinationBatch == null)
                {
                    continue;
                }
                if (transfer.DestinationBatch.Prid == Batch.Prid  )
                {
                    trfs.Add(transfer);
                }
            }

            return trfs;

        }
       /// <summary>
       /// Inbound transfers that also have a source batch, that is, material passed on from another
       /// batch.
       /// </summary>
       public List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> InboundBatches()
       {


           List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if (transfer.DestinationBatch == null)
                {
                    continue;
                }
                if (transfer.DestinationBatch.Prid == Batch.Prid  && transfer.SourceBatch != null)
                {
                    trfs.Add(transfer);
                }
            }

            return trfs;

        }
       /// <summary>
       /// Inbound transfers with no source batch, that is, material not coming from any traced
       /// batch.
       /// </summary>
       public List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> ConsumedMaterials()
       {


           List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if (transfer.DestinationBatch == null)
                {
                    continue;
                }
                if (transfer.DestinationBatch.Prid == Batch.Prid  && transfer.SourceBatch == null)
                {
                    trfs.Add(transfer);
                }
            }

            return trfs;
        }

        /// <summary>
        /// All transfers whose source is this batch, whatever their destination; it is the union of
        /// OutboundBatches and ProducedMaterials.
        /// </summary>
        public List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> OutboundTransfers()
        {


            List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if (transfer.SourceBatch == null)
                {
                    continue;
                }
                if (transfer.SourceBatch.Prid == Batch.Prid)
                {
                    trfs.Add(transfer);
                }
            }

            return trfs;

        }
       /// <summary>
       /// Outbound transfers that go on to another batch.
       /// </summary>
       public List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> OutboundBatches()
       {


           List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if (transfer.SourceBatch == null)
                {
                    continue;
                }
                if (transfer.SourceBatch.Prid == Batch.Prid  && transfer.DestinationBatch  != null )
                {
                    trfs.Add(transfer);
                }
            }

            return trfs;

        }
       /// <summary>
       /// Outbound transfers with no destination batch.
       /// </summary>
       public List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> ProducedMaterials()
       {


           List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if (transfer.SourceBatch == null)
                {
                    continue;
                }
                if (transfer.SourceBatch.Prid == Batch.Prid  && transfer.DestinationBatch  == null )
                {
                    trfs.Add(transfer);
                }
            }

            return trfs;

        }

        /// <summary>
        /// Sums Value over transfers out of and into this batch whose MaterialTypeName matches the
        /// argument as a case-insensitive regular expression. The match is not anchored, so any
        /// substring match counts, and characters like dots or brackets in the argument act as
        /// regex syntax. Incoming and outgoing quantities are added, not netted. Example: 10 out
        /// and 4 in gives 14.
        /// </summary>
        public float TotalAmountOfMaterialType(string materialType)
        {
            float _quantity = 0;

            Regex matTypeNameR = new Regex(materialType,  RegexOptions.IgnoreCase | RegexOptions.Compiled);
            List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                // First pass: transfers leaving this batch.
                if (transfer.SourceBatch == null)
                {
                    continue;
                }
                if (transfer.SourceBatch.Prid == Batch.Prid )
                {
                    // Regex.Match throws ArgumentNullException if a transfer has no
                    // MaterialTypeName.
                    if (matTypeNameR.Match ( transfer.MaterialTypeName ).Success)
                    {
                        trfs.Add(transfer);
                    }
                }
            }

            // Second pass: transfers arriving at this batch. A transfer whose source and
            // destination are both this batch passes both checks and is summed twice.
            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if ( transfer.DestinationBatch == null )
                {
                    continue;
                }
                if (transfer.DestinationBatch.Prid == Batch.Prid )
                {
                    if (matTypeNameR.Match ( transfer.MaterialTypeName ).Success)
                    {
                        trfs.Add(transfer);
                    }
                }
            }

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in trfs )
            {
                _quantity += transfer.Value;
            }

            return _quantity;

        }

        /// <summary>
        /// Same two-pass sum as TotalAmountOfMaterialType, but the pattern is matched against
        /// BaseMaterialName. With no matching transfers the result is 0.
        /// </summary>
        public float TotalAmountOfBaseMaterial(string baseMaterialName)
        {
            float _quantity = 0;

            Regex matNameR = new Regex(baseMaterialName,  RegexOptions.IgnoreCase | RegexOptions.Compiled);
            List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if (transfer.SourceBatch == null)
                {
                    continue;
                }
                if (transfer.SourceBatch.Prid == Batch.Prid )
                {
                    if (matNameR.Match ( transfer.BaseMaterialName).Success)
                    {
                        trfs.Add(transfer);
                    }
                }
            }

            // Incoming pass; its results are appended to the outgoing ones before the sum, so
            // order does not affect the total.
            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if ( transfer.DestinationBatch == null )
                {
                    continue;
                }
                if (transfer.DestinationBatch.Prid == Batch.Prid )
                {
                    if (matNameR.Match ( transfer .BaseMaterialName ).Success)
                    {
                        trfs.Add(transfer);
                    }
                }
            }
            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in trfs )
            {
                _quantity += transfer.Value;
            }

            return _quantity;

        }
        /// <summary>
        /// Same two-pass sum again, matched against MaterialName. A pattern such as "salt" also
        /// matches any longer name that contains it, so anchor it with ^ and $ for an exact name.
        /// </summary>
        public float TotalAmountOfMaterial(string material)
        {
            float _quantity = 0;

            Regex matNameR = new Regex(material,  RegexOptions.IgnoreCase | RegexOptions.Compiled);
            List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer> trfs = new List< SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer>();

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if (transfer.SourceBatch == null)
                {
                    continue;
                }
                if (transfer.SourceBatch.Prid == Batch.Prid )
                {
                    if (matNameR.Match ( transfer.MaterialName).Success)
                    {
                        trfs.Add(transfer);
                    }
                }
            }

            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in BatchTracing.Transfers )
            {
                if ( transfer.DestinationBatch == null )
                {
                    continue;
                }
                if (transfer.DestinationBatch.Prid == Batch.Prid )
                {
                    if (matNameR.Match ( transfer .MaterialName ).Success)
                    {
                        trfs.Add(transfer);
                    }
                }
            }
            // The float total may lose precision when many large values are added.
            foreach (SeldaRio.BatchXpert.DataBase.BatchTrace.BatchTransfer transfer in trfs )
            {
                _quantity += transfer.Value;
            }

            return _quantity;
        }

    }
}
