// Data-block layout of the control modules and units in the PLC (BatchConfig names a module only by type, number and
// PLC, so the layout is fixed here):
//   - one data block per module type, its number 15 + the type's EnumControlModules value:
//       DB16 actuators, DB17 digital inputs, DB18 analog inputs, DB19 counters, DB20 regulators (PID), DB21 messages,
//       DB22 switches, DB23 values, DB24 frequency converters, DB25 polygon tables, DB26 units, DB34 modules X,
//       DB35 material modules;
//   - module n takes the record from byte n * size on: 16 bytes, 100 for polygon tables (024 reads them so);
//   - every record starts with the status double word St (as the SCADA reads "<type><no>.St"): bit 16#1 GAl (alarm
//     coming, DBX3.0), 16#2 GAls (alarm gone, DBX3.1), 16#4 OpMsg (units, messages) or Warning (analog inputs,
//     counters) (DBX3.2), 16#200 Ign (DBX2.1), 16#400 Sim (DBX2.2), 16#8000 Maint (actuators, DBX2.7),
//     16#800000 Warning (regulators, DBX1.7);
//   - then, from byte 4 of the record:
//       actuator      DBX4.0 On, DBX4.1 Off, DBX4.2 Auto, DInt 8 SwCntVal (switchings), DInt 12 RunTimeVal (seconds)
//       frequency c.  DBX4.0 On, DBX4.1 Off, DBX4.2 Auto, Real 8 PVal
//       digital input, switch   DBX4.0 Sig
//       analog input, value, material module   Real 4 PVal
//       counter       DInt 4 PVal
//       regulator     Real 4 PVal, DBX8.0 Auto
//       polygon table Real 4 + 8 (i - 1) Xi, Real 8 + 8 (i - 1) Yi, i = 1..12
//       unit          DBX4.0 Run, DBX4.1 Pause, DBX4.2 Hold, Int 6 ProgNo, Int 8 StepNo, Int 10 Phase
//       message, module X       the status only
//   Parameter tags (exported; CMReader.WriteModules writes them back): SwCntVal, RunTimeVal and the polygon points.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules;
using SeldaRio.PLC.S7;

namespace SeldaRio.BatchXpert.PLC.ControlModules
{
    /// <summary>
    /// A control module of a PLC with its tags; CMReader fills the tag values.
    /// </summary>
    public abstract class CMBase : INotifyPropertyChanged
    {
        private readonly int _No;
        private readonly int _PlcNo;
        private readonly int _DBNumber;
        private readonly int _RecordStart;
        private readonly Dictionary<string, CMTag> _Tags = new Dictionary<string, CMTag>();
        private DateTime _LastOnlineUpdate = DateTime.MinValue;

        public event PropertyChangedEventHandler PropertyChanged;

        protected CMBase(int No, int PlcNo, EnumControlModules ModuleType, int RecordSize)
        {
            _No = No;
            _PlcNo = PlcNo;
            _DBNumber = 15 + (int)ModuleType;
            _RecordStart = No * RecordSize;
            AddBit("GAl", 3, 0, CMTag.EnumTagType.StatusTag);
            AddBit("GAls", 3, 1, CMTag.EnumTagType.StatusTag);
            AddBit("Ign", 2, 1, CMTag.EnumTagType.StatusTag);
            AddBit("Sim", 2, 2, CMTag.EnumTagType.StatusTag);
        }

        public int No
        {
            get { return _No; }
        }

        public int PlcNo
        {
            get { return _PlcNo; }
        }

        public Dictionary<string, CMTag> Tags
        {
            get { return _Tags; }
        }

        /// <summary>When the tags were last read; DateTime.MinValue before the first read.</summary>
        public DateTime LastOnlineUpdate
        {
            get { return _LastOnlineUpdate; }
        }

        public bool GAl
        {
            get { return GetBit("GAl"); }
        }

        public bool GAls
        {
            get { return GetBit("GAls"); }
        }

        public bool Sim
        {
            get { return GetBit("Sim"); }
        }

        public bool Ign
        {
            get { return GetBit("Ign"); }
        }

        /// <summary>
        /// The PLC module of a module of the batch configuration.
        /// </summary>
        public static CMBase CreateFromDatabase(DatabaseControlModuleBase Module)
        {
            int no = Module.No;
            int plcNo = Convert.ToInt32(Module.Data["BC_PLC_NO"]);
            switch (Module.ModuleType)
            {
                case EnumControlModules.Actuator: return new BxAct(no, plcNo);
                case EnumControlModules.DigitalInput: return new BxDIn(no, plcNo);
                case EnumControlModules.AnalogInput: return new BxAIn(no, plcNo);
                case EnumControlModules.Counter: return new BxCnt(no, plcNo);
                case EnumControlModules.Regulator: return new BxPID(no, plcNo);
                case EnumControlModules.Message: return new BxMsg(no, plcNo);
                case EnumControlModules.Switch: return new BxSwitch(no, plcNo);
                case EnumControlModules.ValueX: return new BxValue(no, plcNo);
                case EnumControlModules.Frequencyconverter: return new BxFC(no, plcNo);
                case EnumControlModules.Polygon: return new BxPolygon(no, plcNo);
                case EnumControlModules.ModuleX: return new BxModX(no, plcNo);
                case EnumControlModules.Material: return new BxMM(no, plcNo);
                default: throw new NotSupportedException(String.Format("No PLC module for {0} {1}", Module.ModuleType, no));
            }
        }

        protected void AddBit(string Name, int ByteOffset, int Bit, CMTag.EnumTagType TagType)
        {
            AddTag(Name, String.Format("DBX{0}.{1}", _RecordStart + ByteOffset, Bit), TagType);
        }

        /// <summary>A value of the record: Type is Int, DInt or Real.</summary>
        protected void AddValue(string Name, string Type, int ByteOffset, CMTag.EnumTagType TagType)
        {
            AddTag(Name, Type + (_RecordStart + ByteOffset), TagType);
        }

        private void AddTag(string Name, string Address, CMTag.EnumTagType TagType)
        {
            _Tags.Add(Name, new CMTag(new S7Value(Name, String.Format("DB{0}.{1}", _DBNumber, Address)), TagType));
        }

        /// <summary>The values CMReader reads for this module.</summary>
        internal S7ValueList GetValueList()
        {
            S7ValueList list = new S7ValueList();
            foreach (CMTag tag in _Tags.Values)
            {
                list.Add(tag.S7Value);
            }
            return list;
        }

        internal void OnLoaded()
        {
            _LastOnlineUpdate = DateTime.Now;
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, new PropertyChangedEventArgs(String.Empty));
            }
        }

        private bool GetBit(string Name)
        {
            return Convert.ToBoolean(_Tags[Name].Value);
        }
    }
}
