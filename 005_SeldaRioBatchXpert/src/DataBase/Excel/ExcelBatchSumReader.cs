using System;
using System.Collections.Generic;
using SeldaRio.BatchXpert.DataBase.BatchReport;
using System.Reflection;
using SeldaRio.ExpressionEvaluation;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.BatchXpert.DataBase.Excel
{                               
    /// <summary>
    /// A wrapper diesigned for usinf the BDE in Excel
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class ExcelBatchSumReader
    {
        /// <summary>
        /// Every public member delegates to this reader, so the chosen batch and Prid live in it,
        /// not in this wrapper.
        /// </summary>
        private BatchSumReader _BatchSumReader;

        public ExcelBatchSumReader()
        {
            _BatchSumReader = new BatchSumReader();
        }

        public BDE BDE
        {
            get
            {
                return _BatchSumReader.BDE;
            }
            set
            {
                _BatchSumReader.BDE = value;
            }
        }

        public int Prid
        {
            get
            {
                return _BatchSumReader.Prid;
            }
            set
            {
                _BatchSumReader.Prid = value;
            }
        }

        /// <summary>
        /// Load the batch with given ProgNo between the two DateTimes
        /// </summary>
        /// <param name="ProgNo">The number of program</param>
        /// <param name="AreaNo">The number of aera</param>
        /// <param name="FromDate">From what date to start the search</param>
        /// <param name="ToDate">What date to end the sarch</param>
        public void SetBatchByProgNo(int ProgNo, int AreaNo, DateTime FromDate, DateTime ToDate)
        {
            // GetBatches throws ArgumentNullException when BDE is null. ByTime rows are sorted by
            // AREA_NO and then newest first, so the first match is the newest batch with this
            // ProgNo in the area.
            var BatchRep = new BatchRepReader(BDE);
            foreach (var Batch in BatchRep.GetBatches(FromDate, ToDate, BatchRepReader.EnumBatchOrder.ByTime))
            {
                if (Batch.ProgNo == ProgNo && Batch.AreaNo == AreaNo)
                {
                    // If nothing in the range matches, Batch keeps whatever batch was chosen
                    // before; it is not cleared.
                    _BatchSumReader.Batch = Batch;
                    break;
                }
            }
        }

        /// <summary>
        /// Load the batch with given BatchNo between the two DateTimes
        /// </summary>
        /// <param name="BatchNo">The number of batch</param>
        /// <param name="AreaNo">The number of aera</param>
        /// <param name="FromDate">From what date to start the search</param>
        /// <param name="ToDate">What date to end the sarch</param>
        public void SetBatchByBatchNo(int BatchNo, int AreaNo, DateTime FromDate, DateTime ToDate)
        {
            // Same search as SetBatchByProgNo, matched on BatchNo; the newest match in the area
            // wins, and a miss leaves the earlier batch in place.
            var BatchRep = new BatchRepReader(BDE);
            foreach (var Batch in BatchRep.GetBatches(FromDate, ToDate, BatchRepReader.EnumBatchOrder.ByTime))
            {
                if (Batch.BatchNo == BatchNo && Batch.AreaNo == AreaNo)
                {
                    _BatchSumReader.Batch = Batch;
                    break;
                }
            }
        }

        /// <summary>
        /// The Batch_ members read the batch chosen by the last matching SetBatchBy call.
        /// </summary>
        public string Batch()
        {
            return _BatchSumReader.Batch.ToString();
        }

        public int Batch_Prid()
        {
            return _BatchSumReader.Batch.Prid;
        }

        public int Batch_AreaNo()
        {
            return _BatchSumReader.Batch.AreaNo;
        }

        public string Batch_AreaName()
        {
            return _BatchSumReader.Batch.AreaName;
        }

        public int Batch_BatchNo()
        {
            return _BatchSumReader.Batch.BatchNo;
        }

        public int Batch_ProgNo()
        {
            return _BatchSumReader.Batch.ProgNo;
        }

        public string Batch_ProgName()
        {
            return _BatchSumReader.Batch.ProgName;
        }

        public DateTime Batch_Time()
        {
            return _BatchSumReader.Batch.Time;
        }

        /// <summary>
        /// This member has no access modifier, so it is private and not exposed through COM; the
        /// Unit_ members return its fields one by one.
        /// </summary>
        string Unit(int ClassNo)
        {
            return _BatchSumReader.Unit(ClassNo).ToString();
        }

        public int Unit_ID(int ClassNo)
        {
            return _BatchSumReader.Unit(ClassNo).ID;
        }

        public string Unit_Name(int ClassNo)
        {
            return _BatchSumReader.Unit(ClassNo).Name;
        }

        public int Unit_ClassNo(int ClassNo)
        {
            return _BatchSumReader.Unit(ClassNo).ClassNo;
        }

        public DateTime Unit_Time(int ClassNo)
        {
            return _BatchSumReader.Unit(ClassNo).Time;
        }

        public string Unit_Info(int ClassNo)
        {
            return _BatchSumReader.Unit(ClassNo).Info;
        }

        public int Unit_InfoID(int ClassNo)
        {
            // Conversions.ToInteger follows Visual Basic rules, so a numeric string is parsed and
            // a value that cannot be converted throws InvalidCastException.
            return Conversions.ToInteger(_BatchSumReader.Unit(ClassNo).InfoID);
        }

        public string Parameter(int ClassNo, int StepNo, int PhaseNo, int ParmeterNo)
        {
            return _BatchSumReader.Parameter(ClassNo, StepNo, PhaseNo, ParmeterNo).ToString();
        }

        public float Parameter_SP(int ClassNo, int StepNo, int PhaseNo, int ParmeterNo)
        {
            // Narrowed to float for the sheet; if Setpoint is double, digits beyond about seven
            // significant figures are lost.
            return (float)_BatchSumReader.Parameter(ClassNo, StepNo, PhaseNo, ParmeterNo).Setpoint;
        }

        public float Parameter_Val(int ClassNo, int StepNo, int PhaseNo, int ParmeterNo)
        {
            return (float)_BatchSumReader.Parameter(ClassNo, StepNo, PhaseNo, ParmeterNo).ActualValue;
        }

        public string Parameter_Name(int ClassNo, int StepNo, int PhaseNo, int ParmeterNo)
        {
            return _BatchSumReader.Parameter(ClassNo, StepNo, PhaseNo, ParmeterNo).Name;
        }

        public string BX_Parameter_UoM(int ClassNo, int StepNo, int PhaseNo, int ParmeterNo)
        {
            return _BatchSumReader.Parameter(ClassNo, StepNo, PhaseNo, ParmeterNo).UnitOfMeasurement;
        }

        public string BX_Parameter_Type(int ClassNo, int StepNo, int PhaseNo, int ParmeterNo)
        {
            return _BatchSumReader.Parameter(ClassNo, StepNo, PhaseNo, ParmeterNo).Type.ToString();
        }

        /// <summary>
        /// Step event members take ClassNo, StepNo and PhaseNo; the phase event members further
        /// down take no StepNo.
        /// </summary>
        public DateTime FirstStepEvent_Time(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.FirstStepEvent(ClassNo, StepNo, PhaseNo).Time;
        }

        public int FirstStepEvent_InfoID(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.FirstStepEvent(ClassNo, StepNo, PhaseNo).InfoID;
        }

        public string FirstStepEvent_Info(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.FirstStepEvent(ClassNo, StepNo, PhaseNo).Info;
        }

        public string FirstStepEvent_PhaseName(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.FirstStepEvent(ClassNo, StepNo, PhaseNo).PhaseName;
        }

        public DateTime LastStepEvent_Time(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.LastStepEvent(ClassNo, StepNo, PhaseNo).Time;
        }

        public int LastStepEvent_InfoID(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.LastStepEvent(ClassNo, StepNo, PhaseNo).InfoID;
        }

        public string LastStepEvent_Info(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.LastStepEvent(ClassNo, StepNo, PhaseNo).Info;
        }

        public string LastStepEvent_PhaseName(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.LastStepEvent(ClassNo, StepNo, PhaseNo).PhaseName;
        }

        public DateTime FirstPhaseEvent_Time(int ClassNo, int PhaseNo)
        {
            return _BatchSumReader.FirstPhaseEvent(ClassNo, PhaseNo).Time;
        }

        public int FirstPhaseEvent_InfoID(int ClassNo, int PhaseNo)
        {
            return _BatchSumReader.FirstPhaseEvent(ClassNo, PhaseNo).InfoID;
        }

        public string FirstPhaseEvent_Info(int ClassNo, int PhaseNo)
        {
            return _BatchSumReader.FirstPhaseEvent(ClassNo, PhaseNo).Info;
        }

        public string FirstPhaseEvent_PhaseName(int ClassNo, int PhaseNo)
        {
            return _BatchSumReader.FirstPhaseEvent(ClassNo, PhaseNo).PhaseName;
        }

        public DateTime LastPhaseEvent_Time(int ClassNo, int PhaseNo)
        {
            return _BatchSumReader.LastPhaseEvent(ClassNo, PhaseNo).Time;
        }

        public int LastPhaseEvent_InfoID(int ClassNo, int PhaseNo)
        {
            return _BatchSumReader.LastPhaseEvent(ClassNo, PhaseNo).InfoID;
        }

        public string LastPhaseEvent_Info(int ClassNo, int PhaseNo)
        {
            return _BatchSumReader.LastPhaseEvent(ClassNo, PhaseNo).Info;
        }

        public string LastPhaseEvent_PhaseName(int ClassNo, int PhaseNo)
        {
            return _BatchSumReader.LastPhaseEvent(ClassNo, PhaseNo).PhaseName;
        }

        /// <summary>
        /// TimeSpan.ToString gives [d.]hh:mm:ss[.fffffff], so 1 day 2 h 3 min 4 s becomes
        /// "1.02:03:04".
        /// </summary>
        public string TotalTimeOfUnitString(int ClassNo)
        {
            return _BatchSumReader.TotalTimeOfUnit(ClassNo).ToString();
        }

        public string TotalTimeOfStepString(int ClassNo, int StepNo, int PhaseNo)
        {
            return _BatchSumReader.TotalTimeOfStep(ClassNo, StepNo, PhaseNo).ToString();
        }

        public string TotalTimeOfStepsString(int ClassNo, int StepFrom, int StepTo)
        {
            return _BatchSumReader.TotalTimeOfSteps(ClassNo, StepFrom, StepTo).ToString();
        }

        public int TotalTimeOfUnitSeconds(int ClassNo)
        {
            // Math.Round rounds halves to even, so 90.5 s gives 90 and 91.5 s gives 92. The
            // checked cast throws OverflowException above int.MaxValue seconds, which is about 68
            // years.
            return checked((int)Math.Round(_BatchSumReader.TotalTimeOfUnit(ClassNo).TotalSeconds));
        }

        public int TotalTimeOfStepSeconds(int ClassNo, int StepNo, int PhaseNo)
        {
            return checked((int)Math.Round(_BatchSumReader.TotalTimeOfStep(ClassNo, StepNo, PhaseNo).TotalSeconds));
        }

        public int TotalTimeOfStepsSeconds(int ClassNo, int StepFrom, int StepTo)
        {
            return checked((int)Math.Round(_BatchSumReader.TotalTimeOfSteps(ClassNo, StepFrom, StepTo).TotalSeconds));
        }

        public bool HasManualOpUnit(int ClassNo)
        {
            return _BatchSumReader.HasManualOp(ClassNo);
        }

        public bool BX_HasManualOpStep(int ClassNo, int StepNo)
        {
            return _BatchSumReader.HasManualOp(ClassNo, StepNo);
        }                                                                                

        /// <summary>
        /// Use this function to parse an expresion in the excel sheet
        /// </summary>
        /// <param name="Expression">The expressin to parse</param>
        /// <returns>the result of the express as a string</returns>
        public string Expr(string Expression)
        {
            // A new evaluator and a new BasicTokens are built on every call, so Now, PrintDate and
            // PrintTime give the time of this call.
            ExpressionEvaluator Evaluator = new ExpressionEvaluator();
            Evaluator.AddEnvironmentFunctions(new BasicTokens());
            // Adding the reader makes its members callable by name inside an expression, working
            // on the same batch this wrapper has chosen.
            Evaluator.AddEnvironmentFunctions(_BatchSumReader);

            return Conversions.ToString(Evaluator.Parse(Expression).value);
        }

        public string ExcelReportVersion()
        {
            return Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }

        /// <summary>
        /// A class that holds methods and prpertys etc that yoou can use
        /// in this class can the format be changed because it is most likely edited
        /// </summary>
        class BasicTokens
        {
            /// <summary>
            /// Read once in the constructor, so PrintDate, PrintTime and Now agree within one
            /// expression.
            /// </summary>
            DateTime _RenderDateTime;

            public BasicTokens()
            {
                _RenderDateTime = DateTime.Now;
            }

            public string PrintDate
            {
                get
                {
                    // Date keeps a midnight time part, so the text still shows 00:00:00, formatted
                    // with the current culture.
                    return _RenderDateTime.Date.ToString();
                }
            }

            public string PrintTime
            {
                get
                {
                    // TimeOfDay.ToString gives hh:mm:ss.fffffff, for example "14:05:09.1234567",
                    // and does not follow the culture.
                    return _RenderDateTime.TimeOfDay.ToString();
                }
            }

            public DateTime Now
            {
                get
                {
                    return _RenderDateTime;
                }
            }

            public string PCName
            {
                get
                {
                    return My.MyProject.Computer.Name;
                }
            }

            public string OSUserName
            {
                get
                {
                    return My.MyProject.User.Name;
                }
            }                       

            public string ReportVersion
            {
                get
                {
                    return My.MyProject.Application.Info.Version.ToString();
                }
            }

            /// <summary>
            /// This function is for the excel listobjects. the smallest way i have found to work with list 
            /// objects in excel
            /// </summary>
            /// <param name="arg1">First value in list</param>
            /// <param name="arg2">Second value in list</param>
            /// <returns>An array with the 2 values</returns>
            public int[] List(int arg1, int arg2)
            {
                // The overloads stop at five values, so a call with six arguments matches none of
                // them.
                return new int[] { arg1, arg2 };
            }

            /// <summary>
            /// This function is for the excel listobjects. the smallest way i have found to work with list 
            /// objects in excel
            /// </summary>
            /// <param name="arg1">First value in list</param>
            /// <param name="arg2">Second value in list</param>
            /// <param name="arg3">Third value in list</param>
            /// <returns>An array with the 3 values</returns>
            public int[] List(int arg1, int arg2, int arg3)
            {
                return new int[] { arg1, arg2, arg3 };
            }

            /// <summary>
            /// This function is for the excel listobjects. the smallest way i have found to work with list 
            /// objects in excel
            /// </summary>
            /// <param name="arg1">First value in list</param>
            /// <param name="arg2">Second value in list</param>
            /// <param name="arg3">Third value in list</param>
            /// <param name="arg4">Fourth value in list</param>
            /// <returns>An array with the 4 values</returns>
            public int[] List(int arg1, int arg2, int arg3, int arg4)
            {
                return new int[] { arg1, arg2, arg3, arg4 };
            }

            /// <summary>
            /// This function is for the excel listobjects. the smallest way i have found to work with list 
            /// objects in excel
            /// </summary>
            /// <param name="arg1">First value in list</param>
            /// <param name="arg2">Second value in list</param>
            /// <param name="arg3">Third value in list</param>
            /// <param name="arg4">Fourth value in list</param>
            /// <param name="arg5">Fifth value in list</param>
            /// <returns>An array with the 5 values</returns>
            public int[] List(int arg1, int arg2, int arg3, int arg4, int arg5)
            {
                return new int[] { arg1, arg2, arg3, arg4, arg5 };
            }
        }
    }
}
