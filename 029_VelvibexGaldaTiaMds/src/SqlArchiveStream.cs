/*
 * Streams archive rows from a database table over OLE DB through one batched command built in the
 * constructor. For each filtered channel the batch first asks for the last row before the start
 * time. It then asks for all rows between start and end, ordered by timestamp, and finally for
 * each channel's first row after the end time. Request binds the times and opens a reader, and
 * MoveNext walks the rows across result sets in that order. CurrentData turns the current row into
 * a Data value on first access.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds
{
    internal class SqlArchiveStream : IArchiveStream
    {
        private CurrentHdRequestParameters currentRequestParameters;

        private OleDbConnection connection;
        private OleDbCommand command;
        private OleDbDataReader reader;

        private Data currentData;

        public string TableName { get; private set; }

        public short[] Filter { get; private set; }

        public Data CurrentData
        {
            get
            {
                // Columns are read by position: channel id, timestamp, value, flags.
                if (currentData == null)
                    currentData = new Data(reader.GetInt16(0), reader.GetDateTime(1), reader.GetDouble(2), (VariableFlags)reader.GetByte(3));

                return currentData;
            }
        }

        public SqlArchiveStream(string tableName, short[] filter)
        {
            Filter = filter;
            TableName = tableName;

            // Doubling ] keeps the name inside the [ ] quoting, and a null name becomes an empty
            // one.
            string quotedTableName = (TableName ?? string.Empty).Replace("]", "]]");

            connection = new OleDbConnection(GaldaTiaInterface.DbConnectionString);
            connection.Open();

            command = new OleDbCommand();
            command.Connection = connection;

            foreach (short i in filter)
            {
                // OLE DB binds ? parameters by position, so each Parameters entry must be added in
                // the same order as its ? appears in the text.
                command.CommandText += "SELECT TOP(1)* FROM [" + quotedTableName + "] WHERE TIMESTAMP < ? AND CHANNEL_ID_IN_ARCHIVE = " + i + " ORDER BY TIMESTAMP DESC;";
                command.Parameters.Add("TIMESTAMP", OleDbType.DBTimeStamp);
            }

            command.CommandText += "SELECT * FROM [" + quotedTableName + "] WHERE TIMESTAMP BETWEEN ? AND ? AND CHANNEL_ID_IN_ARCHIVE IN (";

            foreach (short i in filter)
            {
                command.CommandText += i + ", ";
            }

            // Removes the trailing ", " left by the loop, so "IN (3, 7, " becomes "IN (3, 7)".
            command.CommandText = command.CommandText.Substring(0, command.CommandText.Length - 2) + ") ORDER BY TIMESTAMP;";
            command.Parameters.Add("TIMESTAMP_FROM", OleDbType.DBTimeStamp);
            command.Parameters.Add("TIMESTAMP_TO", OleDbType.DBTimeStamp);

            foreach (short i in filter)
            {
                command.CommandText += "SELECT TOP(1)* FROM [" + quotedTableName + "] WHERE TIMESTAMP > ? AND CHANNEL_ID_IN_ARCHIVE = " + i + " ORDER BY TIMESTAMP ASC;";
                command.Parameters.Add("TIMESTAMP", OleDbType.DBTimeStamp);
            }
        }

        public bool Request(DateTime from, DateTime to)
        {
            // With n filter ids, parameters 0 to n-1 take the start time, n and n+1 the range, and
            // n+2 to 2n+1 the end time; for filter {3, 7}, indices 0, 1 and 2 get from, and 3, 4
            // and 5 get to.
            int paramCount = Filter.Length;

            currentData = null;

            if (reader != null && !reader.IsClosed)
                reader.Close();

            // Stored before the conversion, so it keeps the caller's original times while the
            // query uses UTC.
            currentRequestParameters = new CurrentHdRequestParameters(from, to);
            from = from.ToUniversalTime();
            to = to.ToUniversalTime();

            command.Parameters[paramCount].Value = from;
            command.Parameters[paramCount + 1].Value = to;

            for (int i = 0; i < paramCount; i++)
            {
                command.Parameters[i].Value = from;
                command.Parameters[i + paramCount + 2].Value = to;
            }

            reader = command.ExecuteReader();

            // Skips empty result sets so the reader rests on the first row found; false means no
            // set returned any row.
            while (!reader.Read())
            {
                if (!reader.NextResult())
                    return false;
            }

            return true;
        }

        public bool MoveNext()
        {
            currentData = null;

            // When a result set runs out, moves on through the following sets until one yields a
            // row.
            if (!reader.Read())
            {
                while (reader.NextResult())
                {
                    if (reader.Read())
                        return true;
                }

                return false;
            }

            return true;
        }

        public void Dispose()
        {
            if (reader != null && !reader.IsClosed)
                reader.Close();

            command.Dispose();
            connection.Dispose();
        }
    }
}
