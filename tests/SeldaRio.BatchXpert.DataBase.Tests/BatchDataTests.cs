using System;
using System.Linq;
using SeldaRio.BatchXpert.DataBase.BatchReport;
using SeldaRio.BatchXpert.DataBase.ManualOperations;
using Xunit;

namespace SeldaRio.BatchXpert.DataBase.Tests
{
    /// <summary>
    /// The batch data (catalog BDE) read and written through the SQL Server stand-in.
    /// </summary>
    [Collection("SqlServer")]
    public class BatchDataTests
    {
        private readonly SqlServerFixture _sql;
        private readonly BDE _bde;
        private readonly DateTime _start = new DateTime(2026, 3, 2, 8, 0, 0);

        public BatchDataTests(SqlServerFixture sql)
        {
            _sql = sql;
            _bde = new BDE(sql.ConnectionString("BDE"));
            foreach (string table in new[] { "BDE_CHARGE", "BDE_UNIT", "BDE_VAL", "BDE_VAL_PARAM", "BDE_MANUAL_OP", "BDE_BATCH_TRANSFER" })
                sql.Execute("BDE", "DELETE FROM " + table);
            sql.Execute("BatchConfig", "DELETE FROM BC_UNIT_CM");
        }

        /// <summary>adds a batch with one unit (PLC 1, unit 3) and two events, the first with two parameters; returns its PRID</summary>
        private int AddBatch(int charge, DateTime time)
        {
            int prid = Convert.ToInt32(_sql.Scalar("BDE", "SELECT ISNULL(MAX(PRID), 0) + 1 FROM BDE_CHARGE"));
            _sql.Execute("BDE", "INSERT INTO BDE_CHARGE (PRID, CHARGE, AREA_NO, PROG_NO, PLC_NO, TIME_ID, AREA_TEXT_0, PROG_TEXT_0, BATCH_NAME, BATCH_TYPE) " +
                "VALUES (@p, @c, 1, 7, 1, @t, 'Brewhouse', 'Lager', 'Lager batch', 0)", "@p", prid, "@c", charge, "@t", time);
            _sql.Execute("BDE", "INSERT INTO BDE_UNIT (BDE_CHARGE_PRID, UNIT_NO, PLC_NO, TIME_ID, INFO_ID, UNIT_TEXT_0, CLASS_NO, IS_RUNNING, TYPE) " +
                "VALUES (@p, 3, 1, @t, '1', 'Mash tun', 2, 0, 0)", "@p", prid, "@t", time);
            int unit = Convert.ToInt32(_sql.Scalar("BDE", "SELECT MAX(ID) FROM BDE_UNIT"));
            _sql.Execute("BDE", "INSERT INTO BDE_VAL (BDE_UNIT_ID, TIME_ID, STEP_NO, PHASE_NO, INFO_ID, PHASE_TEXT_0, TELEGR_NO) VALUES (@u, @t, 1, 4, 1, 'Heat', 11)",
                "@u", unit, "@t", time.AddMinutes(10));
            int val = Convert.ToInt32(_sql.Scalar("BDE", "SELECT MAX(ID) FROM BDE_VAL"));
            _sql.Execute("BDE", "INSERT INTO BDE_VAL_PARAM (PARAM_TYPE, PARAM_VAL, PARAM_SP, PARAM_TEXT_0, PARAM_UNIT_0, PARAM_NO, BDE_VAL_ID) VALUES (0, 64.5, 65, 'Temperature', '°C', 2, @v)", "@v", val);
            _sql.Execute("BDE", "INSERT INTO BDE_VAL_PARAM (PARAM_TYPE, PARAM_VAL, PARAM_SP, PARAM_TEXT_0, PARAM_UNIT_0, PARAM_NO, BDE_VAL_ID) VALUES (0, 12, 12, 'Time', 'min', 1, @v)", "@v", val);
            _sql.Execute("BDE", "INSERT INTO BDE_VAL (BDE_UNIT_ID, TIME_ID, STEP_NO, PHASE_NO, INFO_ID, PHASE_TEXT_0, TELEGR_NO) VALUES (@u, @t, 2, 5, 1, 'Rest', 12)",
                "@u", unit, "@t", time.AddMinutes(30));
            return prid;
        }

        private void AddManualOperation(int telegram, DateTime time, int prid, int objNo, string objCode, string objType)
        {
            _sql.Execute("BDE", "INSERT INTO BDE_MANUAL_OP (TELEGR_NO, TIME_ID, PLC_NO, OBJ_NO, OBJ_CODE, OBJ_TYPE, PRID, CHARGE, STEP, PHASE_NO, VAL_OLD, VAL_NEW, EVENT_ID, OBJ_TEXT_0) " +
                "VALUES (@tel, @t, 1, @no, @code, @type, @p, 0, 1, 4, 1, 2, 1, 'Valve')", "@tel", telegram, "@t", time, "@no", objNo, "@code", objCode, "@type", objType, "@p", prid);
        }

        [Fact]
        public void BatchRepReader_ReadsBatchesWithUnitsEventsAndParameters()
        {
            AddBatch(1001, _start);
            AddBatch(1002, _start.AddDays(-20));

            var reader = new BatchRepReader(_bde);
            var batches = reader.GetBatches(_start.AddDays(-1), _start.AddDays(1));
            reader.PrefetchAllData();

            Batch batch = Assert.Single(batches);
            Assert.Equal(1001, batch.BatchNo);
            Assert.Equal("Brewhouse", batch.AreaName);
            Unit unit = Assert.Single(batch.Units);
            Assert.Equal("Mash tun", unit.Name);
            Assert.Equal(2, unit.Events.Count);
            Assert.Equal(_start.AddMinutes(30), batch.EndTime);
            var parameters = unit.Events[0].Parameters;
            Assert.Equal(new[] { 1, 2 }, parameters.Select(p => p.No));
            Assert.Equal(64.5, parameters[1].ActualValue);
            Assert.Equal("°C", parameters[1].UnitOfMeasurement);
            Assert.Equal(2, unit.Steps.Count);
        }

        [Fact]
        public void Batch_GetBatch_ReadsManualOperationsOfItsUnitAndModules()
        {
            int prid = AddBatch(2001, _start);
            _sql.Execute("BatchConfig", "INSERT INTO BC_UNIT_CM (UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE) VALUES (1, 3, 1, 8, 'ACT')");
            AddManualOperation(1, _start.AddMinutes(5), 0, 8, "V8", "Act");      // a module of the unit, in the unit's time
            AddManualOperation(2, _start.AddHours(5), 0, 8, "V8", "Act");        // the same module after the batch
            AddManualOperation(3, _start.AddMinutes(6), prid, 3, "U3", "Unit");  // the unit itself
            AddManualOperation(4, _start.AddMinutes(7), 0, 9, "V9", "Act");      // a module of no unit

            Batch batch = Batch.GetBatch(_bde, prid);

            Assert.Equal(new[] { 3, 1 }, batch.ManualOperations.Select(m => m.TelegramNo));
            Assert.Throws<System.Collections.Generic.KeyNotFoundException>(() => Batch.GetBatch(_bde, prid + 100));
        }

        [Fact]
        public void ManOpReader_FiltersByObjectCodeAndTime()
        {
            AddManualOperation(11, DateTime.Now.AddDays(-1), 0, 8, "V8", "Act");
            AddManualOperation(12, DateTime.Now.AddDays(-2), 0, 9, "V9", "Act");
            AddManualOperation(13, DateTime.Now.AddDays(-200), 0, 8, "V8", "Act");

            var reader = new ManOpReader(_bde);
            var all = reader.GetManOpEvents(new ManOpFilterOption());
            var v8 = reader.GetManOpEvents(new ManOpFilterOption { ObjectCodeActive = true, ObjectCode = "V8" });

            Assert.Equal(new[] { 11, 12 }, all.Select(m => m.TelegramNo));
            Assert.Equal(new[] { 11 }, v8.Select(m => m.TelegramNo));
            Assert.Equal(13, ManOpEvent.GetManOpEvent(_bde, 13).TelegramNo);
        }

        [Fact]
        public void Writers_RecordBatchEventAndManualOperation()
        {
            int prid = AddBatch(3001, _start);

            new BatchRepWriter(_bde).RecordBatchEvent(1, 21, _start.AddMinutes(40), 3, prid, 3001, 7, 3, 6, 1, BatchRepWriter.BuildParameterString(new[] { 1.5f }, new[] { 1.25f }));
            new ManOpWriter(_bde).RecordManOpEvent(1, 22, _start.AddMinutes(41), 2, 0, 8, prid, 3001, 3, 6, 1, 10f, 20f);

            Unit unit = Batch.GetBatch(_bde, prid).Units[0];
            Assert.Equal(new[] { 1, 2, 3 }, unit.Events.Select(e => e.StepNo));
            ManOpEvent op = ManOpEvent.GetManOpEvent(_bde, 22);
            Assert.Equal(20f, op.ValueNew);
            Assert.Equal(prid, op.Prid);
        }

        private void AddTransfer(int status, int source, int dest, int sourceStart, int sourceEnd, int destStart, int destEnd)
        {
            _sql.Execute("BDE", "INSERT INTO BDE_BATCH_TRANSFER (STATUS, SOURCE_PRID, DEST_PRID, SOURCE_START_ID, SOURCE_END_ID, DEST_START_ID, DEST_END_ID, " +
                "TRANSFER_TYPE, TIME_ID_START, TIME_ID_END, VAL, SHARE) VALUES (@st, @s, @d, @ss, @se, @ds, @de, 0, @t, @t, 100, 1)",
                "@st", status, "@s", source, "@d", dest, "@ss", sourceStart, "@se", sourceEnd, "@ds", destStart, "@de", destEnd, "@t", _start);
        }

        [Fact]
        public void BatchTraceReader_FollowsTransfersOfABatch()
        {
            int source = AddBatch(4001, _start);
            int middle = AddBatch(4002, _start.AddHours(2));
            int dest = AddBatch(4003, _start.AddHours(4));
            int other = AddBatch(4004, _start.AddHours(6));
            AddTransfer(1, source, middle, 1, 10, 1, 10);
            AddTransfer(1, middle, dest, 5, 10, 1, 10);     // takes from what transfer 1 brought
            AddTransfer(0, dest, other, 1, 10, 1, 10);      // inactive
            AddTransfer(1, middle, other, 20, 30, 1, 10);   // takes from another part of the middle batch

            var trace = new BatchTraceReader().GetBatchTraceForBatch(Batch.GetBatch(_bde, source));

            Assert.Equal(new[] { source, middle, dest }, trace.Batches.Select(b => b.Prid).OrderBy(p => p));
            Assert.Equal(2, trace.Transfers.Count);
        }

        [Fact]
        public void BatchTracing_FollowsTheSourcesOfEachTransferFromTheSameBatch()
        {
            int first = AddBatch(6001, _start);
            int second = AddBatch(6002, _start.AddHours(1));
            int middle = AddBatch(6003, _start.AddHours(2));
            int dest = AddBatch(6004, _start.AddHours(4));
            AddTransfer(1, first, middle, 1, 10, 1, 10);
            AddTransfer(1, second, middle, 1, 10, 11, 20);
            AddTransfer(1, middle, dest, 1, 10, 1, 10);     // what the first batch brought
            AddTransfer(1, middle, dest, 11, 20, 11, 20);   // what the second batch brought

            var trace = new BatchTrace.BatchTracing(Batch.GetBatch(_bde, dest));

            Assert.Equal(new[] { first, second, middle, dest }, trace.Batches.Select(b => b.Prid).OrderBy(p => p));
            Assert.Equal(4, trace.Transfers.Select(t => t.TransferID).Distinct().Count());
            Assert.Equal(4, trace.Transfers.Count);
        }

        [Fact]
        public void HistoricDataCleaner_DeletesOnlyOldBatches()
        {
            AddBatch(5001, DateTime.Now.AddDays(-400));
            AddBatch(5002, DateTime.Now.AddDays(-1));
            var cleaner = new BatchConfiguration.HistoricDataCleaner(_bde);

            cleaner.DeleteBatchesOlderThan(TimeSpan.FromDays(365));

            Assert.Equal(1, Convert.ToInt32(_sql.Scalar("BDE", "SELECT COUNT(*) FROM BDE_CHARGE")));
            Assert.Equal(DateTime.Now.AddDays(-1).Date, cleaner.GetYoungestBatch().Date);
        }
    }
}
