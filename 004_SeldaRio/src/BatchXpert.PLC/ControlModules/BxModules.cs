/*
 * Declares one CMBase subclass per control-module type. Each constructor passes the type and
 * record size to the base, which always adds the four status bits first. The constructor then
 * registers the type's own bits and values by their byte offset within one module's record. The
 * base turns each offset into an absolute address in the type's data block, so the same offsets
 * serve every module number. A tag name may appear only once per module, because the tags are kept
 * in a dictionary keyed by name.
 */
using SeldaRio.BatchXpert.DataBase;

// The control-module types of a BatchXpert PLC; their records are described at the top of CMBase.cs.
namespace SeldaRio.BatchXpert.PLC.ControlModules
{
    public class BxAct : CMBase
    {
        /// <summary>
        /// Example: BxAct(3, …) starts its record at byte 3 × 16 = 48, so On becomes DBX52.0 and
        /// RunTimeVal becomes DInt60 in the actuator block.
        /// </summary>
        public BxAct(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Actuator, 16)
        {
            AddBit("Maint", 2, 7, CMTag.EnumTagType.StatusTag);
            AddBit("On", 4, 0, CMTag.EnumTagType.ValueTag);
            AddBit("Off", 4, 1, CMTag.EnumTagType.ValueTag);
            AddBit("Auto", 4, 2, CMTag.EnumTagType.ValueTag);
            // SwCntVal and RunTimeVal are this type's only parameter tags; the two DInts fill
            // bytes 8 to 15, the rest of the 16-byte record.
            AddValue("SwCntVal", "DInt", 8, CMTag.EnumTagType.ParameterTag);
            AddValue("RunTimeVal", "DInt", 12, CMTag.EnumTagType.ParameterTag);
        }
    }

    public class BxFC : CMBase
    {
        public BxFC(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Frequencyconverter, 16)
        {
            AddBit("On", 4, 0, CMTag.EnumTagType.ValueTag);
            AddBit("Off", 4, 1, CMTag.EnumTagType.ValueTag);
            AddBit("Auto", 4, 2, CMTag.EnumTagType.ValueTag);
            AddValue("PVal", "Real", 8, CMTag.EnumTagType.ValueTag);
        }
    }

    public class BxDIn : CMBase
    {
        public BxDIn(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.DigitalInput, 16)
        {
            AddBit("Sig", 4, 0, CMTag.EnumTagType.ValueTag);
        }
    }

    public class BxSwitch : CMBase
    {
        public BxSwitch(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Switch, 16)
        {
            AddBit("Sig", 4, 0, CMTag.EnumTagType.ValueTag);
        }
    }

    public class BxAIn : CMBase
    {
        public BxAIn(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.AnalogInput, 16)
        {
            AddBit("Warning", 3, 2, CMTag.EnumTagType.StatusTag);
            AddValue("PVal", "Real", 4, CMTag.EnumTagType.ValueTag);
        }
    }

    public class BxValue : CMBase
    {
        public BxValue(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.ValueX, 16)
        {
            AddValue("PVal", "Real", 4, CMTag.EnumTagType.ValueTag);
        }
    }

    public class BxMM : CMBase
    {
        public BxMM(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Material, 16)
        {
            AddValue("PVal", "Real", 4, CMTag.EnumTagType.ValueTag);
        }
    }

    public class BxCnt : CMBase
    {
        public BxCnt(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Counter, 16)
        {
            AddBit("Warning", 3, 2, CMTag.EnumTagType.StatusTag);
            AddValue("PVal", "DInt", 4, CMTag.EnumTagType.ValueTag);
        }
    }

    public class BxPID : CMBase
    {
        public BxPID(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Regulator, 16)
        {
            // Unlike the Warning of analog inputs and counters (byte 3, bit 2), the regulator's
            // Warning sits at byte 1, bit 7; Auto follows PVal, whose Real occupies bytes 4 to 7.
            AddBit("Warning", 1, 7, CMTag.EnumTagType.StatusTag);
            AddValue("PVal", "Real", 4, CMTag.EnumTagType.ValueTag);
            AddBit("Auto", 8, 0, CMTag.EnumTagType.ValueTag);
        }
    }

    public class BxMsg : CMBase
    {
        public BxMsg(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Message, 16)
        {
            AddBit("OpMsg", 3, 2, CMTag.EnumTagType.StatusTag);
        }
    }

    public class BxModX : CMBase
    {
        /// <summary>
        /// Adds nothing beyond the status bits that CMBase registers.
        /// </summary>
        public BxModX(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.ModuleX, 16)
        {
        }
    }

    public class BxPolygon : CMBase
    {
        public BxPolygon(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Polygon, 100)
        {
            // Point i puts Xi at 8i − 4 and Yi at 8i: i = 1 gives bytes 4 and 8, and i = 12 gives
            // 92 and 96, so the last Real ends at byte 100 and fills the record size passed to the
            // base.
            for (int i = 1; i <= 12; i++)
            {
                AddValue("X" + i, "Real", 8 * i - 4, CMTag.EnumTagType.ParameterTag);
                AddValue("Y" + i, "Real", 8 * i, CMTag.EnumTagType.ParameterTag);
            }
        }
    }

    public class BxUnit : CMBase
    {
        public BxUnit(int No, int PlcNo) : base(No, PlcNo, EnumControlModules.Unit, 16)
        {
            AddBit("OpMsg", 3, 2, CMTag.EnumTagType.StatusTag);
            AddBit("Run", 4, 0, CMTag.EnumTagType.ValueTag);
            AddBit("Pause", 4, 1, CMTag.EnumTagType.ValueTag);
            AddBit("Hold", 4, 2, CMTag.EnumTagType.ValueTag);
            // The three Int values sit at 6, 8 and 10, two bytes each, ending at byte 12.
            AddValue("ProgNo", "Int", 6, CMTag.EnumTagType.ValueTag);
            AddValue("StepNo", "Int", 8, CMTag.EnumTagType.ValueTag);
            AddValue("Phase", "Int", 10, CMTag.EnumTagType.ValueTag);
        }
    }
}
