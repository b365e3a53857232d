using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Data;
using System.ComponentModel;
using System.Collections;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
    [ComVisible(true)]
    public class CMUniqueOutputAssignment : ConsistencyError
    {
        private List<BatchConfigDataSet.BC_ACTRow> CMs;
        private Object _Description;

        public CMUniqueOutputAssignment(List<BatchConfigDataSet.BC_ACTRow> data)
            : base("I/O", ConsistencyErrorSeverety.Error)
        {
            CMs = data;

            string S = "";

            foreach (BatchConfigDataSet.BC_ACTRow ACT in CMs)
            {
                S += "\r\n" + string.Format("{0} - {1}; ", ACT.NO, ACT.CODE);
            }

            _Description = string.Format("The following Actuators have the same output address {0} in PLC {1}; the actuators are {2}", CMs[0].IO_ADRESS, CMs[0].BC_PLCSRow.TEXT_0, S);
        }

        public override string Description
        {
            get
            { 
                return (String)_Description;
            }
        }

        public override string RepairDetails
        {
            get
            {
                return "Assign unique Output addresses to all Actuators in the same PLC";
            }
        }

        public override bool CanRepair
        {
            get { return false; }
        }

        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();

            foreach (BatchConfigDataSet.BC_PLCSRow PLC in ConfigDataset.BC_PLCS)
            {
                Dictionary<string, List<BatchConfigDataSet.BC_ACTRow>> Adresses = new Dictionary<string, List<BatchConfigDataSet.BC_ACTRow>>();

                foreach (BatchConfigDataSet.BC_ACTRow ACT in PLC.GetBC_ACTRows())
                {
                    if (!string.IsNullOrWhiteSpace(ACT.IO_ADRESS))
                    {
                        if (Adresses.ContainsKey(ACT.IO_ADRESS))
                        {
                            Adresses[ACT.IO_ADRESS].Add(ACT);
                        }
                        else
                        {
                            Adresses.Add(ACT.IO_ADRESS, new List<BatchConfigDataSet.BC_ACTRow>(new BatchConfigDataSet.BC_ACTRow[] { ACT }));
                        }
                    }
                }

                foreach (string IO_ADRESS in Adresses.Keys)
                {
                    if (Adresses[IO_ADRESS].Count > 1)
                    {
                        Errors.Add(new CMUniqueOutputAssignment(Adresses[IO_ADRESS]));
                    }
                }
            }

            return Errors;
        }
    }

    [ComVisible(true)]
    public class CMUniqueInputAssignment : ConsistencyError
    {
        private List<DataRow> Inputs;
        private Object _Description;

        public CMUniqueInputAssignment(List<DataRow> data)
            : base("I/O", ConsistencyErrorSeverety.Warning)
        {
            Inputs = data;

            string S = "";

            foreach (DataRow ACT in Inputs)
            {
                S += "\r\n" + string.Format("{2}: {0} - {1}", ACT["NO"], ACT["CODE"], ControlModuleTableNameConverter.GetControlModuleType(ACT.Table.TableName).ToString());
            }

            _Description = string.Format("The following Actuators and/or Digital Inputs have the same Input address {0} in PLC {1}; the actuators are {2}", Inputs[0]["IO_ADRESS"], Inputs[0]["BC_PLC_NO"], S);
        }

        public override string Description
        {
            get
            {
                return (String)_Description;
            }
        }

        public override string RepairDetails
        {
            get
            {
                return "Assign unique Input addresses to all Actuators and Digital Inputs in the same PLC";
            }
        }

        public override bool CanRepair
        {
            get { return false; }
        }

        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();

            foreach (BatchConfigDataSet.BC_PLCSRow PLC in ConfigDataset.BC_PLCS)
            {
                Dictionary<string, List<DataRow>> Adresses = new Dictionary<string, List<DataRow>>();

                foreach (BatchConfigDataSet.BC_DINRow DIN in PLC.GetBC_DINRows())
                {
                    if (!string.IsNullOrWhiteSpace(DIN.IO_ADRESS))
                    {
                        if (Adresses.ContainsKey(DIN.IO_ADRESS))
                        {
                            Adresses[DIN.IO_ADRESS].Add(DIN);
                        }
                        else
                        {
                            Adresses.Add(DIN.IO_ADRESS, new List<DataRow>(new DataRow[] { DIN }));
                        }
                    }
                }

                foreach (string IO_ADRESS in Adresses.Keys)
                {
                    if (Adresses[IO_ADRESS].Count > 1)
                    {
                        Errors.Add(new CMUniqueInputAssignment(Adresses[IO_ADRESS]));
                    }
                }
            }

            return Errors;
        }
    }

    [ComVisible(true)]
    public class CMUniqueAnalogInputAssignment : ConsistencyError
    {
        private List<BatchConfigDataSet.BC_AINRow> CMs;
        private Object _Description;

        public CMUniqueAnalogInputAssignment(List<BatchConfigDataSet.BC_AINRow> data)
            : base("I/O", ConsistencyErrorSeverety.Warning)
        {
            CMs = data;

            string S = "";

            foreach (BatchConfigDataSet.BC_AINRow ACT in CMs)
            {
                S += "\r\n" + string.Format("{0} - {1}; ", ACT.NO, ACT.CODE);
            }

            _Description = string.Format("The following Analog Inputs have the same Input address {0} in PLC {1}; the Inputs are {2}", CMs[0].IO_ADRESS, CMs[0].BC_PLCSRow.TEXT_0, S);
        }

        public override string Description
        {
            get
            {
                return (String)_Description;
            }
        }

        public override string RepairDetails
        {
            get
            {
                return "Assign unique addresses to all Control Modules in the same PLC";
            }
        }

        public override bool CanRepair
        {
            get { return false; }
        }

        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();

            foreach (BatchConfigDataSet.BC_PLCSRow PLC in ConfigDataset.BC_PLCS)
            {
                Dictionary<string, List<BatchConfigDataSet.BC_AINRow>> Adresses = new Dictionary<string, List<BatchConfigDataSet.BC_AINRow>>();

                foreach (BatchConfigDataSet.BC_AINRow AIN in PLC.GetBC_AINRows())
                {
                    if (!string.IsNullOrWhiteSpace(AIN.IO_ADRESS))
                    {
                        if (Adresses.ContainsKey(AIN.IO_ADRESS))
                        {
                            Adresses[AIN.IO_ADRESS].Add(AIN);
                        }
                        else
                        {
                            Adresses.Add(AIN.IO_ADRESS, new List<BatchConfigDataSet.BC_AINRow>(new BatchConfigDataSet.BC_AINRow[] { AIN }));
                        }
                    }
                }

                foreach (string IO_ADRESS in Adresses.Keys)
                {
                    if (Adresses[IO_ADRESS].Count > 1)
                    {
                        Errors.Add(new CMUniqueAnalogInputAssignment(Adresses[IO_ADRESS]));
                    }
                }
            }

            return Errors;
        }
    }

    [ComVisible(true)]
    public class CMUniqueAnalogOutputAssignment : ConsistencyError
    {
        private List<BatchConfigDataSet.BC_PIDRow> CMs;
        private Object _Description;

        public CMUniqueAnalogOutputAssignment(List<BatchConfigDataSet.BC_PIDRow> data)
            : base("I/O", ConsistencyErrorSeverety.Error)
        {
            CMs = data;

            string S = "";

            foreach (BatchConfigDataSet.BC_PIDRow PID in CMs)
            {
                S += "\r\n" + string.Format("{0} - {1}; ", PID.NO, PID.CODE);
            }

            _Description = string.Format("The following Analog output have the same output address {0} in PLC {1}; the outputs are {2}", CMs[0].IO_ADRESS, CMs[0].BC_PLCSRow.TEXT_0, S);
        }

        public override string Description
        {
            get
            {
                return (String)_Description;
            }
        }

        public override string RepairDetails
        {
            get
            {
                return "Assign unique addresses to all Control Modules in the same PLC";
            }
        }

        public override bool CanRepair
        {
            get { return false; }
        }

        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();

            foreach (BatchConfigDataSet.BC_PLCSRow PLC in ConfigDataset.BC_PLCS)
            {
                Dictionary<string, List<BatchConfigDataSet.BC_PIDRow>> Adresses = new Dictionary<string, List<BatchConfigDataSet.BC_PIDRow>>();

                foreach (BatchConfigDataSet.BC_PIDRow PID in PLC.GetBC_PIDRows())
                {
                    if (!string.IsNullOrWhiteSpace(PID.IO_ADRESS))
                    {
                        if (Adresses.ContainsKey(PID.IO_ADRESS))
                        {
                            Adresses[PID.IO_ADRESS].Add(PID);
                        }
                        else
                        {
                            Adresses.Add(PID.IO_ADRESS, new List<BatchConfigDataSet.BC_PIDRow>(new BatchConfigDataSet.BC_PIDRow[] { PID }));
                        }
                    }
                }

                foreach (string IO_ADRESS in Adresses.Keys)
                {
                    if (Adresses[IO_ADRESS].Count > 1)
                    {
                        Errors.Add(new CMUniqueAnalogOutputAssignment(Adresses[IO_ADRESS]));
                    }
                }
            }

            return Errors;
        }
    }

    [ComVisible(true)]
    public class CMUniqueFrequencyConverterAssignment : ConsistencyError
    {
        private List<BatchConfigDataSet.BC_FCRow> CMs;
        private Object _Description;

        public CMUniqueFrequencyConverterAssignment(List<BatchConfigDataSet.BC_FCRow> data)
            : base("I/O", ConsistencyErrorSeverety.Error)
        {
            CMs = data;

            string S = "";

            foreach (BatchConfigDataSet.BC_FCRow FConv in CMs)
            {
                S += "\r\n" + string.Format("{0} - {1}; ", FConv.NO, FConv.CODE);
            }

            _Description = string.Format("The following Frequency Converter have the same address {0} in PLC {1}; the FConvs are {2}", CMs[0].IO_ADRESS, CMs[0].BC_PLCSRow.TEXT_0, S);
        }

        public override string Description
        {
            get
            {
                return (String)_Description;
            }
        }

        public override string RepairDetails
        {
            get
            {
                return "Assign unique addresses to all Control Modules in the same PLC";
            }
        }

        public override bool CanRepair
        {
            get { return false; }
        }

        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();

            foreach (BatchConfigDataSet.BC_PLCSRow PLC in ConfigDataset.BC_PLCS)
            {
                Dictionary<string, List<BatchConfigDataSet.BC_FCRow>> Adresses = new Dictionary<string, List<BatchConfigDataSet.BC_FCRow>>();

                foreach (BatchConfigDataSet.BC_FCRow FConv in PLC.GetBC_FCRows())
                {
                    if (!string.IsNullOrWhiteSpace(FConv.IO_ADRESS))
                    {
                        if (Adresses.ContainsKey(FConv.IO_ADRESS))
                        {
                            Adresses[FConv.IO_ADRESS].Add(FConv);
                        }
                        else
                        {
                            Adresses.Add(FConv.IO_ADRESS, new List<BatchConfigDataSet.BC_FCRow>(new BatchConfigDataSet.BC_FCRow[] { FConv }));
                        }
                    }
                }

                foreach (string IO_ADRESS in Adresses.Keys)
                {
                    if (Adresses[IO_ADRESS].Count > 1)
                    {
                        Errors.Add(new CMUniqueFrequencyConverterAssignment(Adresses[IO_ADRESS]));
                    }
                }
            }

            return Errors;
        }
    }

    [ComVisible(true)]
    public class CMAbandonedCMUnitAssignment : ConsistencyError
    {
        private List<BatchConfigDataSet.BC_UNIT_CMRow> CMs;
        private Object _Description;

        public CMAbandonedCMUnitAssignment(List<BatchConfigDataSet.BC_UNIT_CMRow> data)
            : base("I/O", ConsistencyErrorSeverety.Warning)
        {
            CMs = data;

            _Description = string.Format("There are some abandoned Unit Control Module assignments. These can be repaired automatically");
        }

        public override string Description
        {
            get
            {
                return (String)_Description;
            }
        }

        public override string RepairDetails
        {
            get
            {
                return "Remove Control Module Assignment";
            }
        }

        public override bool CanRepair
        {
            get { return true; }
        }

        /// <summary>
        /// Checks for existence of refferenced objects from Control Module Assignments. 
        /// 
        /// NOTE: as all consistency check are performed on a a row that was changed and updated TO the database, 
        /// no database calls must be performed. Only information contained in the database itself, using DataSets; This is neccssary!!!!!!
        /// </summary>
        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();

            List<BatchConfigDataSet.BC_UNIT_CMRow> AbandonedAssignments = new List<BatchConfigDataSet.BC_UNIT_CMRow>();

            foreach (BatchConfigDataSet.BC_UNIT_CMRow Row in ConfigDataset.BC_UNIT_CM)
            {
                if (Row.RowState == DataRowState.Deleted)
                {
                    //assignment row is deleted.
                }
                else if (Row.RowState == DataRowState.Detached)
                {
                    //assignment row not yet joined to dataset.
                }
                else if (!ModuleExists(Row) | !UnitExists(Row))
                {
                    //assignment referes to non existing Control modules.
                    AbandonedAssignments.Add(Row);
                }
            }

            if (AbandonedAssignments.Count > 0)
            {
                Errors.Add(new CMAbandonedCMUnitAssignment(AbandonedAssignments));
            }

            return Errors;
        }

        static bool ModuleExists(BatchConfigDataSet.BC_UNIT_CMRow Row)
        {
            int ModPLCNO = Row.MOD_PLC_NO;
            int ModNo = Row.MOD_NO;
            string ModType = Row.MOD_TYPE;

            string TableName = "BC_" + ModType;
            DataTable Table = Row.Table.DataSet.Tables[TableName];

            DataRow[] Rows = Table.Select(string.Format("BC_PLC_NO = {0} AND NO = {1}", ModPLCNO, ModNo));

            return Rows.Length > 0;
        }

        static bool UnitExists(BatchConfigDataSet.BC_UNIT_CMRow Row)
        {
            int UnitPLCNO = Row.UNIT_PLC_NO; ;
            int UnitNo = Row.UNIT_NO;

            string TableName = "BC_UNITS";
            DataTable Table = Row.Table.DataSet.Tables[TableName];

            DataRow[] Rows = Table.Select(string.Format("BC_PLC_NO = {0} AND NO = {1}", UnitPLCNO, UnitNo));

            return Rows.Length > 0;
        }

        public override void Repair(BatchConfigDataSet DataSet)
        {
            foreach (BatchConfigDataSet.BC_UNIT_CMRow Row in CMs)
            {
                Row.Delete();
            }
        }
    }
    
    [ComVisible(true)]
    public class CMAssignmentUnique : ConsistencyError
    {
        private BatchConfigDataSet.BC_UNIT_CMRow CMAssignment;
        private Object _Description;

        public CMAssignmentUnique(BatchConfigDataSet.BC_UNIT_CMRow data)
            : base("Unique", ConsistencyErrorSeverety.Warning)
        {
            CMAssignment = data;

            _Description = string.Format("The Unit assignment for Control Module '{0}{1}' in Unit '{2}' is redundant", 
                CMAssignment.MOD_TYPE, CMAssignment.MOD_NO, CMAssignment.UNIT_NO);
        }

        public override string Description
        {
            get
            {
                return (String)_Description;
            }
        }

        public override string RepairDetails
        {
            get
            {
                return "The spurious control module assignments can be simply deleted since they are redundant";
            }
        }

        public override bool CanRepair
        {
            get { return true; }
        }

        public override void Repair(BatchConfigDataSet DataSet)
        {
            CMAssignment.Delete();
        }

        /// <summary>
        /// Checks that no Control Module Assignment occurs more than once.
        /// </summary>
        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();

            //Build up a id string set
            StringCollection SC = new StringCollection();

            foreach (BatchConfigDataSet.BC_UNIT_CMRow CMAssignment in ConfigDataset.BC_UNIT_CM)
            {
                if (CMAssignment.RowState == DataRowState.Deleted)
                {
                    continue;
                }

                string Id = string.Format("{0}:{1}:{2}:{3}:{4}", CMAssignment.UNIT_PLC_NO,
                    CMAssignment.UNIT_NO,
                    CMAssignment.MOD_TYPE,
                    CMAssignment.MOD_PLC_NO,
                    CMAssignment.MOD_NO);

                if (SC.Contains(Id))
                {
                    Errors.Add(new CMAssignmentUnique(CMAssignment));
                }
                else
                {
                    SC.Add(Id);
                }
            }

            return Errors;
        }
    }

    [ComVisible(true)]
    public class RecipeTextMissingError : ConsistencyError
    {
        BatchConfigDataSet.BC_RECIPESRow RecipeRow;

        public RecipeTextMissingError(BatchConfigDataSet.BC_RECIPESRow data)
            : base("Missing Value", ConsistencyErrorSeverety.Warning)
        {
            RecipeRow = data;
        }

        public override string Description
        {
            get
            {
                return string.Format("The Recipe with Number '{0}' of Class '{1}' in Batch Area '{2}' has no Recipe Text asigned", 
                    RecipeRow.BC_RECIPE_NO, 
                    RecipeRow.BC_CLASS_NO + ": " + RecipeRow.BC_CLASSESRow.TEXT_0, 
                    RecipeRow.BC_CLASSESRow.BC_AREA_NO + ": " + RecipeRow.BC_CLASSESRow.BC_AREASRow.TEXT_0);
            }
        }

        public override string RepairDetails
        {
            get
            {
                return "Create an Recipe Text for the Recipe No in the corresponding Batch Area";
            }
        }

        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();

            foreach (BatchConfigDataSet.BC_RECIPESRow Recipe in ConfigDataset.BC_RECIPES)
            {
                if (Recipe.RowState == DataRowState.Deleted)
                {
                    continue;
                }

                DataRow[] Found = ConfigDataset.BC_RECIPE_TEXT.Select(string.Format("NO = '{0}' AND BC_AREA_NO = '{1}'", Recipe.BC_RECIPE_NO, Recipe.BC_CLASSESRow.BC_AREA_NO));

                if (Found.Length == 0)
                {
                    Errors.Add(new RecipeTextMissingError(Recipe));
                }
            }

            return Errors;
        }

    }

}
