/*
 * Reads the newest TIME_ID and deletes old rows from the BDE_CHARGE and BDE_MANUAL_OP tables over
 * the SQL connection of the BDE passed in. Every method locks that connection object, opens it
 * only if it is closed, and closes it again only if it found it closed, so a caller that already
 * holds it open keeps it open. Batch.GetUnits and Batch.GetBatch lock on the same object, so these
 * statements never interleave with their reads on a shared BDE. The deletes measure age in whole
 * days against the database server's clock, not the local one.
 */
using System;
using System.Linq;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    [ComVisible(true)]
    public class HistoricDataCleaner
    {
        private BDE _Data;
        public BDE Data
        {
            get { return _Data; }
        }
        /// <summary>
        /// The BDE is only stored here; a null one fails at the first method call, when
        /// Data.SQLConnection is read.
        /// </summary>
        public HistoricDataCleaner(BDE data)
        {
            _Data = data;
        }
        public DateTime GetYoungestBatch()
        {
            string queryStatement = "Select Max(TIME_ID) from BDE_CHARGE";
            System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(queryStatement, Data.SQLConnection);
            // Serializes use of the one connection with any other code that also locks on it.
            lock (Data.SQLConnection)
            {
                // The state is saved before opening so that the close below undoes only an open
                // done here.
                var curState = Data.SQLConnection.State;
                if (Data.SQLConnection.State == System.Data.ConnectionState.Closed)
                    Data.SQLConnection.Open();
                object result = cmd.ExecuteScalar();
                if (curState == System.Data.ConnectionState.Closed)
                    Data.SQLConnection.Close();
                // Max over an empty table yields NULL, which arrives as DBNull; the method then
                // returns default(DateTime), 0001-01-01 00:00, rather than throwing.
                if (result is DBNull)
                    return new DateTime();
                return Convert.ToDateTime(result);
            }
        }
        public DateTime GetYoungestManualOperation()
        {
            string queryStatement = "Select Max(TIME_ID) from BDE_MANUAL_OP";
            System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(queryStatement, Data.SQLConnection);
            lock (Data.SQLConnection)
            {
                var curState = Data.SQLConnection.State;
                if (Data.SQLConnection.State == System.Data.ConnectionState.Closed)
                    Data.SQLConnection.Open();
                object result = cmd.ExecuteScalar();
                if (curState == System.Data.ConnectionState.Closed)
                    Data.SQLConnection.Close();
                // Same empty-table rule as GetYoungestBatch: no rows gives default(DateTime).
                if (result is DBNull)
                    return new DateTime();
                return Convert.ToDateTime(result);
            }
        }
        /// <summary>
        /// Removes every BDE_CHARGE row whose TIME_ID lies more than the given whole number of days
        /// before GETDATE() on the server.
        /// </summary>
        public void DeleteBatchesOlderThan(TimeSpan Time)
        {
            string queryStatement = @"Delete from BDE_CHARGE where TIME_ID < DATEADD(day, -{0}, GETDATE())";
            // Fractions of a day are dropped, so 30.75 days becomes "30" and the cutoff is
            // DATEADD(day, -30, GETDATE()); a span under one day gives 0, a cutoff of now.
            queryStatement = string.Format(queryStatement, Math.Floor(Time.TotalDays));
            System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(queryStatement, Data.SQLConnection);
            lock (Data.SQLConnection)
            {
                var curState = Data.SQLConnection.State;
                if (Data.SQLConnection.State == System.Data.ConnectionState.Closed)
                    Data.SQLConnection.Open();
                cmd.ExecuteNonQuery();
                if (curState == System.Data.ConnectionState.Closed)
                    Data.SQLConnection.Close();
            }
        }
        public void DeleteManualOperationsOlderThan(TimeSpan Time)
        {
            string queryStatement = @"Delete from BDE_MANUAL_OP where TIME_ID < DATEADD(day, -{0}, GETDATE())";
            // Same cutoff rule as DeleteBatchesOlderThan: 7.9 days becomes 7, and manual
            // operations older than 7 days before server time are removed.
            queryStatement = string.Format(queryStatement, Math.Floor(Time.TotalDays));
            System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(queryStatement, Data.SQLConnection);
            lock (Data.SQLConnection)
            {
                var curState = Data.SQLConnection.State;
                if (Data.SQLConnection.State == System.Data.ConnectionState.Closed)
                    Data.SQLConnection.Open();
                cmd.ExecuteNonQuery();
                if (curState == System.Data.ConnectionState.Closed)
                    Data.SQLConnection.Close();
            }
        }
    }
}
