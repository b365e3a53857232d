/*
 * Wraps rows of a batch report as a read-only tree: a unit row, the event rows recorded for it,
 * and the parameter rows of each event. Child lists are loaded on first use by parameterized SQL
 * queries on the shared BDE connection, with each adapter fill done under a lock on that
 * connection object, and the results are kept in fields for later reads. Unit derives its end
 * time, steps, duration and abort verdict from its event list, and its manual operations from a
 * query bounded by its start and end times. Display texts are picked by BDE.LanguageID, and info
 * texts come from a resource table with logged fallbacks.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using SeldaRio.Logging;
using System.Reflection;
using System.Resources;
using SeldaRio.BatchXpert.DataBase.ManualOperations;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using System.Linq;

namespace SeldaRio.BatchXpert.DataBase.BatchReport
{
	/// <summary>
	/// One BDE_UNIT row of a batch; CreatNewParent supplies its Batch by looking it up with the
	/// row's BDE_CHARGE_PRID.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	[ComVisible(false)]
	public class Unit : NamedBDEObjectBase<Batch>
	{
		/// <summary>
		/// Null until GetEvents fills it; while it is null, every read of Events runs the query.
		/// </summary>
		internal List<UnitEvent> _SequenceEvents;
		/// <summary>
		/// No ORDER BY, so events come in whatever order the server returns; EndTime and
		/// GetUnitSteps use that order as it is.
		/// </summary>
		private const string _QueryGetUnitEvents = "SELECT * FROM BDE_VAL Where BDE_UNIT_ID = @BDE_UNIT_ID";
		/// <summary>
		/// Filled by GetUnitManualOperations on the first read of ManualOperations.
		/// </summary>
		private IList<ManOpEvent> _ManualOperations = null;

		private IList<UnitStep> _Steps;

		private string _Info;

		/// <summary>
		/// Remembered result of WasAborted, only read back once the unit is no longer running.
		/// </summary>
		private bool? _wasAborted;

		/// <summary>
		/// Static, so one resource table is shared by every Unit.
		/// </summary>
		private static ResourceManager RM = new ResourceManager("SeldaRio.BatchXpert.BatchInfo", typeof(UnitEvent).Assembly);
		private DsBDE.BDE_UNITRow _Data
		{
			get
			{
				DsBDE.BDE_UNITRow _row = ((DsBDE.BDE_UNITRow)Data);
				return _row;
			}
		}

		/// <summary>
		/// Lang1 and Lang2 read UNIT_TEXT_1 and UNIT_TEXT_2; any other language falls back to
		/// UNIT_TEXT_0.
		/// </summary>
		public override string Name
		{
			get
			{
				string _OutName = null;

				switch (BDE.LanguageID)
				{
					case EnumLanguageID.Lang1:
						{
							_OutName = Conversions.ToString(_Data["UNIT_TEXT_1"]);
							break;
						}
					case EnumLanguageID.Lang2:
						{
							_OutName = Conversions.ToString(_Data["UNIT_TEXT_2"]);
							break;
						}
					default:
						{
							_OutName = Conversions.ToString(_Data["UNIT_TEXT_0"]);
							break;
						}
				}


				return _OutName;
			}
		}

		/// <summary>
		/// The first read runs GetEvents, which also stores the list, so later reads return that
		/// same list without a query.
		/// </summary>
		public IList<UnitEvent> Events
		{
			get
			{
				IList<UnitEvent> _OutValue;
				if (_SequenceEvents == null)
				{
					_OutValue = GetEvents();
				}
				else
				{
					_OutValue = _SequenceEvents;
				}

				return _OutValue;
			}
		}

		public IList<ManOpEvent> ManualOperations
		{
			get
			{
				IList<ManOpEvent> _OutValue;
				if (_ManualOperations == null)
				{
					_OutValue = GetUnitManualOperations();
				}
				else
				{
					_OutValue = _ManualOperations;
				}

				return _OutValue;
			}
		}

		/// <summary>
		/// Built once from Events and kept, so a later GetEvents call does not regroup the steps.
		/// </summary>
		public IList<UnitStep> Steps
		{
			get
			{
				if (_Steps == null)
				{
					_Steps = GetUnitSteps() ;
				}

				IList<UnitStep> _Out = _Steps;

				return _Out;
			}
		}

		public int ID
		{
			get
			{
				return _Data.ID;
			}
		}

		public int PlcNo
		{
			get
			{
				return _Data.PLC_NO;
			}
		}

		public int No
		{
			get
			{
				return _Data.UNIT_NO;
			}
		}

		public int ClassNo
		{
			get
			{
				return _Data.CLASS_NO;
			}
		}

		public DateTime Time
		{
			get
			{
				return _Data.TIME_ID;
			}
		}

		/// <summary>
		/// Resolved from the resource table on first read and then cached.
		/// </summary>
		public string Info
		{
			get
			{
				if (_Info == null)
				{
					_Info = Conversions.ToString(GetEventInfoFromResource());
				}
				return _Info;
			}
		}

		/// <summary>
		/// Kept as a string here and put straight into the resource key.
		/// </summary>
		public string InfoID
		{
			get
			{
				return _Data.INFO_ID;
			}
		}

		internal Unit(DsBDE.BDE_UNITRow Data, BDE BDE, Batch Parent) : base(Data, BDE, Parent)
		{
			_Steps = null;
			_Info = null;
			_wasAborted = default(bool?);
		}

		/// <summary>
		/// Queries on every call and replaces _SequenceEvents, so calling it directly refreshes
		/// what Events returns.
		/// </summary>
		public List<UnitEvent> GetEvents()
		{

			SqlCommand _Query = new SqlCommand(_QueryGetUnitEvents);

			_Query.Parameters.Add("@BDE_UNIT_ID", SqlDbType.Int).Value = _Data.ID;
			_Query.Connection = BDE.SQLConnection;

			DsBDE.BDE_VALDataTable _Table = new DsBDE.BDE_VALDataTable();

			SqlDataAdapter _Adapter = new SqlDataAdapter(_Query);

			// Every fill in this file locks the connection object, so adapters never use the
			// shared connection at the same time.
			lock (BDE.SQLConnection)
			{

				_Adapter.Fill(_Table);
			}

			_SequenceEvents = new List<UnitEvent>();

			foreach (DsBDE.BDE_VALRow _Row in _Table.Rows)
			{
				_SequenceEvents.Add(new UnitEvent(_Row, BDE, this));
			}

			List<UnitEvent> _Out = _SequenceEvents;
			return _Out;
		}

		public override string ToString()
		{
			return No + ": " + Name;
		}

		protected override Batch CreatNewParent()
		{
			Batch _Out = Batch.GetBatch(BDE, _Data.BDE_CHARGE_PRID);
			return _Out;
		}

		public DateTime StartTime
		{
			get
			{
				return Time;
			}
		}

		/// <summary>
		/// Time of the last event in list order; with no events it equals Time, so Duration is
		/// zero. Example: Time 10:00 and last event 10:45 give a Duration of 45 minutes.
		/// </summary>
		public DateTime EndTime
		{
			get
			{
				if (Events.Count == 0)
				{
					return Time;
				}

				return Events[(Events.Count - 1)].Time;
			}
		}

		public EnumUnitType UnitType
		{
			get
			{
				EnumUnitType _Out = (EnumUnitType)_Data.TYPE;
				return _Out;
			}
		}

		public TimeSpan Duration
		{
			get
			{
				return EndTime.Subtract(StartTime);
			}
		}

		/// <summary>
		/// Same calculation as Duration.
		/// </summary>
		public TimeSpan TotalTime
		{
			get
			{
				return EndTime.Subtract(StartTime);
			}
		}

		/// <summary>
		/// Judges abortion from the end events of the unit's steps; only a finished unit with a
		/// counted verdict reuses the stored answer.
		/// </summary>
		public bool WasAborted ()
		{
			if (!IsRunning && _wasAborted.HasValue)
			{
				return _wasAborted.Value;
			}

			int WasOkEvents = 0;
			int WasAbortEvents = 0;

			foreach (UnitEvent evt in Events)
			{
				// Events with step 0 are not counted.
				if (evt.StepNo == 0)
				{
					continue;
				}

				// InfoID 1 counts as a completion and 3, 4 and 5 as abortions; any other id is
				// ignored.
				if (evt.InfoID == 1)
				{
					WasOkEvents++;
				}
				else if (evt.InfoID == 3)
				{
					WasAbortEvents++;
				}
				else if (evt.InfoID == 4)
				{
					WasAbortEvents++;
				}
				else if (evt.InfoID == 5)
				{
					WasAbortEvents++;
				}
			}

			// Neither branch below stores _wasAborted, so this case is worked out again on each
			// call.
			if (WasOkEvents + WasAbortEvents == 0)
			// no completions and no abortions - nope, no end-event
			{
				if (Events.Count == 0) // something went wrong
				{
					return true;
				}

				// aborted if the last event is older than 24h and there is still no end event
				return Events[Events.Count - 1].Time.CompareTo(System.DateTime.Now.Subtract(new TimeSpan(1, 0, 0, 0))) < 0;
			}

			// A tie is not an abort. Example: 1 completion and 1 abortion give 0.5, so false; 1
			// and 2 give 0.33, so true.
			_wasAborted = (double)WasOkEvents / (WasOkEvents + WasAbortEvents) < 0.5;
			return _wasAborted.Value;
		}

		public bool IsRunning
		{

			get
			{
				return _Data.IS_RUNNING;
			}
		}

		/// <summary>
		/// Looks up "ID" plus InfoID; if that text is missing, returns the "Unknown" text followed
		/// by the id in brackets, and if that is missing too, returns the key itself. Example:
		/// InfoID "7" with no "ID7" entry returns the Unknown text plus " (7)".
		/// </summary>
		private object GetEventInfoFromResource()
		{
			try
			{
				string s = RM.GetString("ID" + InfoID);

				if (string.IsNullOrWhiteSpace(s))
				{
					LogManager.DefLogger.Warning("Resource id not found for Batch Info id {0}", InfoID);

					s = RM.GetString("Unknown");
					if (string.IsNullOrWhiteSpace(s))
					{
						LogManager.DefLogger.Warning("Resource id not found for text 'Unknown'");
						return "ID" + InfoID;
					}
					else
					{
						return s + " (" + InfoID + ")";
					}
				}
				else
				{
					return s;
				}
			}
			catch (Exception excep)
			{
				LogManager.DefLogger.Error("Resource id not found for Batch Info id {0}. The error was", InfoID, excep.Message);
				return "ID" + InfoID;
			}
		}


		/// <summary>
		/// Returns a list of all steps in this unit represenmted as UnitStep objects.
		/// </summary>
		private IList<UnitStep> GetUnitSteps()
		{
			// Groups runs of consecutive events with the same StepNo into UnitStep objects; each
			// step starts where the previous one ended, the first at the unit's StartTime.
			// Example: steps 1,1,2,1 give three groups [1,1], [2], [1], since a step number coming
			// back starts a new group.
			List<UnitStep> steps = new List<UnitStep>();
			DateTime stepStartTime = StartTime;
			int stepNo = -1;
			List<UnitEvent> evtOfCurrentStep = new List<UnitEvent>();

			foreach (UnitEvent evt in Events)
			{
				// -1 marks that no event has been seen yet, so the first event sets the current
				// step.
				if (stepNo == -1)
				{
					stepNo = evt.StepNo;
				}

				if (stepNo != evt.StepNo)
				{
					UnitStep step = new UnitStep(evtOfCurrentStep, stepStartTime, this);
					steps.Add(step);

					// The next step starts at the end the finished step computed.
					stepStartTime = step.EndTime;
					stepNo = evt.StepNo;
					evtOfCurrentStep = new List<UnitEvent>();
				}
				evtOfCurrentStep.Add(evt);
			}
			// The last group is always added, so a unit with no events still yields one step with
			// an empty event list.
			steps.Add(new UnitStep(evtOfCurrentStep, stepStartTime, this));

			return steps;
		}

		/// <summary>
		/// Joins two sets: manual operations on modules linked to this unit in BC_UNIT_CM (same
		/// module number and PLC, type compared ignoring case) within StartTime to EndTime, and
		/// operations logged directly on this unit number and PLC for the batch's Prid. UNION drops
		/// duplicate rows, and the result is newest first.
		/// </summary>
		private IList<ManOpEvent> GetUnitManualOperations()
		{
			var query = @"Select ManOps.TELEGR_NO,ManOps.TIME_ID,ManOps.PLC_NO,ManOps.OBJ_NO,ManOps.OBJ_CODE,ManOps.OBJ_TYPE,ManOps.PRID,ManOps.CHARGE,ManOps.STEP,ManOps.PHASE_NO,ManOps.VAL_OLD,ManOps.VAL_NEW,ManOps.EVENT_ID,ManOps.OBJ_TEXT_0,ManOps.OBJ_TEXT_1,ManOps.OBJ_TEXT_2,ManOps.PHASE_TEXT_0,ManOps.PHASE_TEXT_1,ManOps.PHASE_TEXT_2,ManOps.EVENT_INFO_0,ManOps.EVENT_INFO_1,ManOps.EVENT_INFO_2,ManOps.USER_ID,ManOps.USER_NAME,ManOps.STATION_ID,ManOps.STATION_NAME,ManOps.BATCH_NAME
                                        from BDE_MANUAL_OP as ManOps
	                                    Inner Join (Select MOD_PLC_NO, MOD_NO, MOD_TYPE from BatchConfig.dbo.BC_UNIT_CM Where UNIT_NO = @UnitNo AND UNIT_PLC_NO = @PLCNo) as UnitCM
	                                    on ManOps.OBJ_NO = UnitCM.MOD_NO 
	                                    AND ManOps.PLC_NO = UnitCM.MOD_PLC_NO
	                                    AND	UPPER(ManOps.OBJ_TYPE) = UPPER(UnitCM.MOD_TYPE)
	                                    Where ManOps.TIME_ID between @DateFrom and @DateTo
                                   
                                    Union

                                    Select ManOps.TELEGR_NO,ManOps.TIME_ID,ManOps.PLC_NO,ManOps.OBJ_NO,ManOps.OBJ_CODE,ManOps.OBJ_TYPE,ManOps.PRID,ManOps.CHARGE,ManOps.STEP,ManOps.PHASE_NO,ManOps.VAL_OLD,ManOps.VAL_NEW,ManOps.EVENT_ID,ManOps.OBJ_TEXT_0,ManOps.OBJ_TEXT_1,ManOps.OBJ_TEXT_2,ManOps.PHASE_TEXT_0,ManOps.PHASE_TEXT_1,ManOps.PHASE_TEXT_2,ManOps.EVENT_INFO_0,ManOps.EVENT_INFO_1,ManOps.EVENT_INFO_2,ManOps.USER_ID,ManOps.USER_NAME,ManOps.STATION_ID,ManOps.STATION_NAME,ManOps.BATCH_NAME
                                        from BDE_MANUAL_OP as ManOps
                                        Where ManOps.PRID = @Prid AND ManOps.OBJ_NO = @UnitNo AND ManOps.PLC_NO = @PLCNo 
	                                
                                    Order by ManOps.TIME_ID Desc ";

			SqlCommand SqlCmd = new SqlCommand(query, BDE.SQLConnection);
			SqlCmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = this.No;
			SqlCmd.Parameters.Add("@PLCNo", System.Data.SqlDbType.Int).Value = this.PlcNo;
			SqlCmd.Parameters.Add("@DateFrom", System.Data.SqlDbType.DateTime).Value = this.StartTime;
			// EndTime reads Events, so this may first run the event query.
			SqlCmd.Parameters.Add("@DateTo", System.Data.SqlDbType.DateTime).Value = this.EndTime;
			SqlCmd.Parameters.Add("@Prid", System.Data.SqlDbType.Int).Value = this.Parent.Prid;

			DsManuOP.BDE_MANUAL_OPDataTable tblManOps = new DsManuOP.BDE_MANUAL_OPDataTable();
			SqlDataAdapter _Adapter = new SqlDataAdapter(SqlCmd);
			lock (BDE.SQLConnection)
			{
				_Adapter.Fill(tblManOps);
			}

			List<ManOpEvent> eventList = new List<ManOpEvent>();
			foreach (DsManuOP.BDE_MANUAL_OPRow dataRow in tblManOps.Rows)
			{
				ManOpEvent evt = new ManOpEvent(dataRow, BDE);
				eventList.Add(evt);
			}

			_ManualOperations = eventList;

			return eventList;
		}

		/// <summary>
		/// Builds Steps, and with them Events, on first call; true as soon as any step reports a
		/// manual operation.
		/// </summary>
		public bool hasManualOp()
		{
			foreach (UnitStep step in Steps)
			{
				if (step.HasManualOp())
				{
					return true;
				}
			}
			return false;
		}
	}

	/// <summary>
	/// One BDE_VAL row, a recorded event of a Unit, whose parameters come from BDE_VAL_PARAM.
	/// </summary>
	[ComVisible(false)]
	public class UnitEvent:NamedBDEObjectBase<Unit>
	{
		/// <summary>
		/// Null until GetParameters runs; DataTable hands out this table as loaded.
		/// </summary>
		private DsBDE.BDE_VAL_PARAMDataTable _DataTable;

		internal List<UnitParameter> _SequenceParameters;

		/// <summary>
		/// Parameters come back sorted by PARAM_NO ascending.
		/// </summary>
		private const string _QueryGetPArameters = @"SELECT BDE_VAL_PARAM.* 
	                                                    FROM BDE_VAL_PARAM 
	                                                    Where BDE_VAL_ID = @BDE_VAL_ID 
	                                                    ORDER BY BDE_VAL_PARAM.PARAM_NO ASC ";

		private string _Info;

		private static ResourceManager RM = new ResourceManager("SeldaRio.BatchXpert.BatchInfo", typeof(UnitEvent).Assembly);
		private DsBDE.BDE_VALRow _Data
		{
			get
			{
				DsBDE.BDE_VALRow _row = ((DsBDE.BDE_VALRow)(Data));
				return _row;
			}
		}

		public System.Data.DataTable DataTable
		{
			get
			{
				System.Data.DataTable _Out = _DataTable;
				return _Out;
			}
		}

		/// <summary>
		/// Each read wraps the cached list in a new ReadOnlyCollection; the first read runs
		/// GetParameters.
		/// </summary>
		public ReadOnlyCollection<UnitParameter> Parameters
		{
			get
			{
				ReadOnlyCollection<UnitParameter> _OutValues;
				if (_SequenceParameters == null)
				{
					_OutValues = GetParameters();
				}
				else
				{
					_OutValues = new ReadOnlyCollection<UnitParameter>(_SequenceParameters);
				}

				return _OutValues;
			}
		}

		/// <summary>
		/// Example: step 3, phase 2 named "Heat" gives "3 [2]-Heat  (time)  info", the time
		/// formatted with the current culture.
		/// </summary>
		public override string Name
		{
			get
			{
				return StepNo + " [" + PhaseNo + "]-" + PhaseName + "  (" + Time.ToString() + ")  " + Info;
			}
		}

		public int ID
		{
			get
			{
				return _Data.ID;
			}
		}

		public DateTime Time
		{
			get
			{
				return _Data.TIME_ID;
			}
		}

		public string Info
		{
			get
			{
				if (_Info == null)
				{
					_Info = Conversions.ToString(GetEventInfoFromResource());
				}

				return _Info;
			}
		}

		public int StepNo
		{
			get
			{
				return _Data.STEP_NO;
			}
		}

		public int PhaseNo
		{
			get
			{
				return _Data.PHASE_NO;
			}
		}

		public string PhaseName
		{
			get
			{
				string _OutName = null;
				switch (BDE.LanguageID)
				{
					case EnumLanguageID.Lang1:
						{
							_OutName = _Data.PHASE_TEXT_1;
							break;
						}
					case EnumLanguageID.Lang2:
						{
							_OutName = _Data.PHASE_TEXT_2;
							break;
						}
					default:
						{
							_OutName = _Data.PHASE_TEXT_0;
							break;
						}
				}
				return _OutName;
			}
		}

		public int InfoID
		{
			get
			{
				return _Data.INFO_ID;
			}
		}

		public int TelegramNumber
		{
			get
			{
				return Conversions.ToInteger(_Data.TELEGR_NO);
			}
		}

		internal UnitEvent(DsBDE.BDE_VALRow Data, BDE BDE, Unit Parent)
					: base(Data, BDE, Parent)
		{
			_Info = null;
		}

		/// <summary>
		/// Queries on every call and replaces both _DataTable and _SequenceParameters.
		/// </summary>
		public ReadOnlyCollection<UnitParameter> GetParameters()
		{
			SqlCommand _Query = new SqlCommand(_QueryGetPArameters);

			_Query.Parameters.Add("@BDE_VAL_ID", SqlDbType.Int).Value = _Data.ID;
			_Query.Connection = BDE.SQLConnection;
			// Five times the command's default timeout, which for SqlCommand is 30 seconds, so 150
			// seconds.
			_Query.CommandTimeout = 5 * _Query.CommandTimeout;

			_DataTable = new DsBDE.BDE_VAL_PARAMDataTable();

			SqlDataAdapter _Adapter = new SqlDataAdapter(_Query);
			lock (BDE.SQLConnection)
			{
				_Adapter.Fill(_DataTable);
			}

			_SequenceParameters = new List<UnitParameter>();

			foreach (DsBDE.BDE_VAL_PARAMRow _Row in _DataTable.Rows)
			{
				_SequenceParameters.Add(new UnitParameter(_Row, BDE, this));
			}

			ReadOnlyCollection<UnitParameter> _Out = new ReadOnlyCollection<UnitParameter>(_SequenceParameters);
			return _Out;
		}

		/// <summary>
		/// Loads one event by its id with no parent Unit; throws KeyNotFoundException when no row
		/// matches.
		/// </summary>
		public static UnitEvent GetUnitEvent(BDE BDE, int ID)
		{
			string _CommandText = "SELECT * FROM BDE_VAL Where BDE_VAL.ID = @ID";

			SqlCommand _Query = new SqlCommand(_CommandText, BDE.SQLConnection);

			_Query.Parameters.Add("@ID", SqlDbType.Int).Value = ID;
			DsBDE.BDE_VALDataTable _Table = new DsBDE.BDE_VALDataTable();

			SqlDataAdapter _Adapter = new SqlDataAdapter(_Query);

			lock (BDE.SQLConnection)
			{
				_Adapter.Fill(_Table);
			}

			if (_Table.Rows.Count == 0)
			{
				throw new KeyNotFoundException(string.Format("the Unit Event with ID '{0}' could not be found", ID));
			}

			UnitEvent _Out = new UnitEvent((DsBDE.BDE_VALRow)_Table.Rows[0], BDE, null);
			return _Out;
		}

		/// <summary>
		/// Returns null, so no Unit is looked up for an event.
		/// </summary>
		protected override Unit CreatNewParent()
		{
			Unit _Out = null;
			return _Out;
		}

		/// <summary>
		/// Same fallback order as Unit's lookup, with the integer id turned into text for the key.
		/// </summary>
		private object GetEventInfoFromResource()
		{
			try
			{
				string s = RM.GetString("ID" + Convert.ToString(InfoID));

				if (string.IsNullOrWhiteSpace(s))
				{
					LogManager.DefLogger.Warning("Resource id not found for Batch Info id {0}", InfoID);

					s = RM.GetString("Unknown");
					if (string.IsNullOrWhiteSpace(s))
					{
						LogManager.DefLogger.Warning("Resource id not found for text 'Unknown'");
						return "ID" + Convert.ToString(InfoID);
					}
					else
					{
						return s + " (" + Convert.ToString(InfoID) + ")";
					}
				}
				else
				{
					return s;
				}
			}
			catch (Exception excep)
			{
				LogManager.DefLogger.Error("Resource id not found for Batch Info id {0}. The error was", InfoID, excep.Message);
				return "ID" + Convert.ToString(InfoID);
			}
		}
	}

	/// <summary>
	/// One BDE_VAL_PARAM row, a setpoint and actual value recorded for a UnitEvent.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	[ComVisible(false)]
	public class UnitParameter : NamedBDEObjectBase<UnitEvent>
	{
		private DsBDE.BDE_VAL_PARAMRow _Data
		{
			get
			{
				DsBDE.BDE_VAL_PARAMRow _row = ((DsBDE.BDE_VAL_PARAMRow)Data);
				return _row;
			}
		}

		public override string Name
		{
			get
			{
				string _OutName = null;
				switch (BDE.LanguageID)
				{
					case EnumLanguageID.Lang1:
						{
							_OutName = Conversions.ToString(_Data["PARAM_TEXT_1"]);
							break;
						}
					case EnumLanguageID.Lang2:
						{
							_OutName = Conversions.ToString(_Data["PARAM_TEXT_2"]);
							break;
						}
					default:
						{
							_OutName = Conversions.ToString(_Data["PARAM_TEXT_0"]);
							break;
						}
				}
				return _OutName;
			}
		}

		public int No
		{
			get
			{
				return _Data.PARAM_NO;
			}
		}

		public double Setpoint
		{
			get
			{
				return _Data.PARAM_SP;
			}
		}

		public double ActualValue
		{
			get
			{
				return _Data.PARAM_VAL;
			}
		}

		public double Sp
		{
			get
			{
				return Setpoint;
			}
		}

		public double Val
		{
			get
			{
				return ActualValue;
			}
		}

		/// <summary>
		/// Lang1 and Lang2 use their own unit column and fall back to PARAM_UNIT_0 when that column
		/// is null; any other language uses PARAM_UNIT_0.
		/// </summary>
		public string UnitOfMeasurement
		{
			get
			{
				string _OutValue = null;

				switch (BDE.LanguageID)
				{
					case EnumLanguageID.Lang1:
						{
							if (_Data.PARAM_UNIT_1 == null)
							{
								_OutValue = _Data.PARAM_UNIT_0;
							}
							else
							{
								_OutValue = _Data.PARAM_UNIT_1;
							}
							break;
						}

					case EnumLanguageID.Lang2:
						{
							if (_Data.PARAM_UNIT_2 == null)
							{
								_OutValue = _Data.PARAM_UNIT_0;
							}
							else
							{
								_OutValue = _Data.PARAM_UNIT_2;
							}
							break;
						}

					default:
						{
							_OutValue = _Data.PARAM_UNIT_0;
							break;
						}
				}

				return _OutValue;
			}
		}

		public string UoM//shorter than 'UnitOfMeasurement'
		{
			get
			{
				return UnitOfMeasurement;
			}

		}

		public EnumParameterType Type
		{
			get
			{
				return (EnumParameterType)_Data.PARAM_TYPE;
			}
		}

		internal UnitParameter(DsBDE.BDE_VAL_PARAMRow Data, BDE BDE, UnitEvent Parent) : base(Data, BDE, Parent)
		{
		}

		/// <summary>
		/// "0.##" prints at most two decimals and drops trailing zeros: 12.5 with "kg" gives "12.5
		/// kg", 3.0 gives "3 kg".
		/// </summary>
		public override string ToString()
		{
			return ActualValue.ToString("0.##") + " " + UnitOfMeasurement;
		}

		public string ToStringSp()
		{
			return Setpoint.ToString("0.##") + " " + UnitOfMeasurement;
		}

		public string ToStringVal()
		{
			return ToString();
		}

		/// <summary>
		/// Example: setpoint 80, actual 78.25, unit "°C" gives "80 / 78.25 °C".
		/// </summary>
		public string ToStringSpVal()
		{
			return Setpoint.ToString("0.##") + " / " + ActualValue.ToString("0.##") + " " + UnitOfMeasurement;
		}

		/// <summary>
		/// Returns null, so no UnitEvent is looked up for a parameter.
		/// </summary>
		protected override UnitEvent CreatNewParent()
		{
			UnitEvent _Out = null;
			return _Out;
		}
	}
}
