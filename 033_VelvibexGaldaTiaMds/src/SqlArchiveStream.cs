using System;
using System.Data;
using System.Data.OleDb;
using Velvibex.GaldaTia.Ms.Common;
using Velvibex.GaldaTia.Mds.Common;

namespace Velvibex.GaldaTia.Mds {
	/// <summary>
	/// Reads records from a database table through one batched command with three groups of
	/// SELECTs.
	/// </summary>
	internal class SqlArchiveStream : IArchiveStream {
		#region Fields
		
		CurrentHdRequestParameters currentRequestParameters;
		Data currentData;
		/// <summary>
		/// Verbindung zum OleDB Data Provider.
		/// </summary>
		OleDbConnection connection;
		/// <summary>
		/// Das vorbereitete OleDB Kommando.
		/// </summary>
		OleDbCommand command;
		/// <summary>
		/// Der aktuelle Datenbank Reader.
		/// </summary>
		OleDbDataReader reader;
		
		#endregion
		#region Properties
		
		public string TableName {
			get;
			private set;
		}
		
		public short[] Filter {
			get;
			private set;
		}
		
		/// <summary>
		/// Built only when first read, from the columns channel, timestamp, value and flags in that
		/// order.
		/// </summary>
		public Data CurrentData { 
			get {
				// Data-Object nur erstellen, wenn es wirklich benötigt wird.
				if (currentData == null)
					currentData = new Data(reader.GetInt16(0), reader.GetDateTime(1), reader.GetDouble(2), (VariableFlags)reader.GetByte(3));
				return currentData;
			}
		}
		
		#endregion
		#region Constructor
		
		public SqlArchiveStream(string tableName, short[] filter) {
			Filter = filter;
			TableName = tableName;
			// Vebindung zum OleDB Datenbankserver herstellen
			connection = new OleDbConnection(GaldaTiaInterface.DbConnectionString);
			connection.Open();
			// Das command wird mit allen SELECT statements vorbereitet.
			command = new OleDbCommand() { Connection = connection };
			// Im ersten SELECT die Records, welche vor TimeStamp stehen, aber am nähsten dazu sind.
			foreach (short id in filter) {
				// The channel id is a short, so adding it to the text cannot inject SQL; the time
				// is always passed as a parameter.
				command.CommandText += "SELECT TOP(1)* FROM " + QuoteIdentifier(TableName) + " WHERE TIMESTAMP < ? AND CHANNEL_ID_IN_ARCHIVE = " + id + " ORDER BY TIMESTAMP DESC;";
				command.Parameters.Add("TIMESTAMP", OleDbType.DBTimeStamp);
			}
			// Im zweiten SELECT alle Records zwischen timeFrom und timeTo.
			command.CommandText += "SELECT * FROM " + QuoteIdentifier(TableName) + " WHERE TIMESTAMP BETWEEN ? AND ? AND CHANNEL_ID_IN_ARCHIVE IN (";
			foreach (short id in filter)
				command.CommandText += id + ", ";
			// Drops the trailing ", ". An empty filter would leave "IN )", so at least one channel
			// is needed.
			command.CommandText = command.CommandText.Substring(0, command.CommandText.Length - 2) + ") ORDER BY TIMESTAMP;";
			command.Parameters.Add("TIMESTAMP_FROM", OleDbType.DBTimeStamp);
			command.Parameters.Add("TIMESTAMP_TO", OleDbType.DBTimeStamp);
			// Die SELECTs für nach dem TimeTo.
			foreach (short id in filter) {
				command.CommandText += "SELECT TOP(1)* FROM " + QuoteIdentifier(TableName) + " WHERE TIMESTAMP > ? AND CHANNEL_ID_IN_ARCHIVE = " + id + " ORDER BY TIMESTAMP ASC;";
				command.Parameters.Add("TIMESTAMP", OleDbType.DBTimeStamp);
			}
		}
		
		#endregion
		#region Methods
		
		/// <summary>
		/// Setzt den Tabellennamen in eckige Klammern und maskiert enthaltene Klammern.
		/// </summary>
		static string QuoteIdentifier(string name) {
			// Doubling ']' keeps the table name inside one bracketed identifier.
			return "[" + (name ?? String.Empty).Replace("]", "]]") + "]";
		}
		
		/// <summary>
		/// Führt die SELECTs für den gewünschten Zeitraum aus
		/// und setzt den Reader auf den ersten Datensatz.
		/// </summary>
		/// <param name="from">UTC</param>
		/// <param name="to">UTC</param>
		public bool Request(DateTime from, DateTime to) {
			// The parameter order has to match the text: n "before" values, then from and to, then
			// n "after" values.
			int channelcount = Filter.Length;
			currentData = null;
			if (reader != null && !reader.IsClosed)
				reader.Close();
			currentRequestParameters = new CurrentHdRequestParameters(from, to);
			// The database stores times in UTC, but the request parameters keep the values as
			// passed in.
			from = from.ToUniversalTime();
			to = to.ToUniversalTime();
			command.Parameters[channelcount].Value = from;
			command.Parameters[channelcount + 1].Value = to;
			for (int i = 0; i < channelcount; i++) {
				command.Parameters[i].Value = from;
				command.Parameters[i + channelcount + 2].Value = to;
			}
			reader = command.ExecuteReader();
			// Leere Resultsets überspringen.
			while (!reader.Read()) {
				if (!reader.NextResult())
					return false;
			}
			return true;
		}
		
		/// <summary>
		/// Bewegt den SQL Reader zum nächsten Datensatz.
		/// </summary>
		public bool MoveNext() {
			currentData = null;
			// Wenn im aktuellen Result Set kein RecordSet verfügbr ist,
			// leere Resultsets überspringen.
			if (!reader.Read()) {
				// Result sets are read in order: the last value before the range, then the range,
				// then the first value after it.
				while (reader.NextResult()) {
					if (reader.Read())
						return true;
				}
				return false;
			}
			return true;
		}
		
		public void Dispose() {
			// Alle offenen Ressourcen schliessen bzw. entladen.
			if (reader != null && !reader.IsClosed)
				reader.Close();
			command.Dispose();
			connection.Dispose();
		}
		
		#endregion
	}
}
