using Microsoft.VisualBasic;
using SeldaRio.BatchXpert.DataBase.BatchReport;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data.Common;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.Tools
{
    [ComVisible(true)]
    public class DatabaseMockupProvider
    {
        public DatabaseMockupProvider()
        {
        }

        /// <summary>
        /// Builds one batch with one unit, one phase event and one temperature parameter so report
        /// layouts and tokens can be previewed without a live batch database.
        /// </summary>
        public static Batch GetBatchReportMockup()
        {
            DsBDE bde = new DsBDE();

            var batchChargeRow = bde.BDE_CHARGE.AddBDE_CHARGERow(
                1234,//  ByVal PROD_CHARGE_ID As System.Nullable(Of Integer), _
                1,// ByVal AXTYPE_ID As System.Nullable(Of Integer), _
                1,///  ByVal PRVERSION As System.Nullable(Of Integer), _
                1,// ByVal PRSTATUS As System.Nullable(Of Integer), _
                DateAndTime.Now.Subtract(TimeSpan.FromHours(1)),// ByVal START_DATE As System.Nullable(Of Date), _
                "Fake Area", //  ByVal AREA_NAME As String, _
                "Fake Area",// ByVal AREA_LNAME As String, _
                "Fake Area",
                "Fake Program", //ByVal PR_NAME As String, _
                "Fake Program",
                "Fake Program",
                "Fake batch", //ByVal PRODUCT_NAME As String, _
                0);// ByVal PRARCHIVE As Integer)

            // The unit row is linked to the batch through PRID, which the dataset assigns when the
            // charge row is added, so the charge row must be added first.
            var unitRow = bde.BDE_UNIT.AddBDE_UNITRow(
                batchChargeRow.PRID, //  ByVal BDE_CHARGE_ID As Integer, _
                1, //  ByVal UNIT_NO As Short, _
                1, // ByVal STATUS_INFO As Short, _
                DateAndTime.Now.Subtract(TimeSpan.FromHours(1)), // ByVal DEDICATE_UNITDATE As System.Nullable(Of Date), _
                "Fake Info ID", // ByVal PRINFO As String, _
                "Fake Unit Name",
                "Fake Unit Name",
                "Fake Unit Name",
                1, //Unit id 
                false,
                (short)0);// ByVal PROG_EVENTNO As Short)
            // The event is stamped one hour in the past, the same time used for the batch start
            // and the unit dedication, so all three times agree in the preview.
            var sequenceEventStartRow = bde.BDE_VAL.AddBDE_VALRow(
                unitRow.ID, // ByVal BDE_UNIT_ID As Integer, _
                DateAndTime.Now.Subtract(TimeSpan.FromHours(1)), // ByVal VTIMESTAMP As System.Nullable(Of Date), _
                1, // ByVal EVENTNO As Short, _
                1, // ByVal CYCLENO As Short, _
                0, // ByVal EVENTTYP As Short, _
                "Fake Phase", //ByVal VNAME As String, _
                "Fake Phase",
                "Fake Phase",
                1.ToString());

            // VAL_ID takes the event row's ID, so the parameter row is added only after the event
            // row exists.
            var parameterValue = bde.BDE_VAL_PARAM.AddBDE_VAL_PARAMRow(
                        1,// ByVal VALUETYP As Short, _
                        0d,//  ByVal VALUE As Object, _
                        0d,// ByVal VALUENOM As Object, _
                        "Fake Parameter", ///ByVal NAME As String, _
                        "°C",// ByVal UNIT As String, _
                        0,// ByVal IDENTIFIER As Short, _
                        sequenceEventStartRow.ID,// ByVal VAL_ID As Integer, / VAL_NAME As String, / VAL_LNAME As String, / VAL_SNAME As String, / VAL_UNIT As String, / VAL_LUNIT As String
                        "Fake Parameter",
                        "Fake Parameter",
                        "Fake Parameter",
                        "°C",
                        "°C");

            BatchRepReader reader = new BatchRepReader();

            // The batch is bound to the reader's BDE dataset, not to bde, so the mockup rows live
            // in a dataset other than the one the objects are given; they are used here only as
            // row data.
            var result = new Batch(batchChargeRow, reader.BDE, reader);

            var unit = new Unit(unitRow, result.BDE, result);
            // The unit, event and parameter lists are filled in directly, so the mockup does not
            // depend on the rows being found through the reader's dataset.
            result._units = new List<Unit>(new Unit[] { unit });
            var sequenceEventStart = new UnitEvent(sequenceEventStartRow, unit.BDE, unit);
            unit._SequenceEvents = new List<UnitEvent>(new UnitEvent[] { sequenceEventStart });
            var sequenceParameter = new UnitParameter(parameterValue, sequenceEventStart.BDE, sequenceEventStart);
            sequenceEventStart._SequenceParameters = new List<UnitParameter>(new UnitParameter[] { sequenceParameter });

            return result;
        }
    }
}
