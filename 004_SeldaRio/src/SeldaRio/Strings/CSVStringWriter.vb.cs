/*
 * Builds delimited text with header, metadata and comment lines. CSVStringBuilder writes rows into
 * one StringBuilder under a small row-state machine. CSVStringWriter copies its own format
 * settings into a fresh builder, then writes the metadata, the header and each DataRow of a
 * DataTable, in that order. A row is opened by a New or Append…Row call, filled field by field and
 * closed by TerminateRow, and opening a row first closes any open one. Errors raised while writing
 * a row are wrapped with the count of rows written so far, then either collected or rethrown.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using System.Data;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using static Microsoft.VisualBasic.CompilerServices.Operators;

namespace SeldaRio.Strings
{
    /// <summary>
    /// Row-at-a-time text builder. Field appends check the current row kind, so a header field can
    /// go only into a header row and a data field only into a data row.
    /// </summary>
    public class CSVStringBuilder
    {
        private char _Delimiter;
        private string _RecordTerminator;
        private string _HeaderToken;
        private string _MetadataToken;
        private string _CommentToken;
        private bool _QuoteAllFields;
        private bool _QuoteStringFields;
        private bool _IgnoreEmptyFields;
        private StringBuilder _SB;
        /// <summary>
        /// Kind of the row now open; NewRow means no row is open and nothing awaits a terminator.
        /// </summary>
        private EnumRowState _RowState;
        /// <summary>
        /// True until the first field of the open row is written; it decides whether a delimiter
        /// goes before the next field.
        /// </summary>
        private bool _isFirstField;
        /// <summary>
        /// Defaults give semicolon-separated fields, CRLF line ends, ':' before header and metadata
        /// lines and '//' before comments, with no quoting.
        /// </summary>
        public CSVStringBuilder()
        {
            _Delimiter = ';';
            _RecordTerminator = "\r\n";
            _HeaderToken = ":";
            _MetadataToken = ":";
            _CommentToken = "//";
            _QuoteAllFields = false;
            _QuoteStringFields = false;
            _IgnoreEmptyFields = false;
            _SB = new StringBuilder();
            _RowState = EnumRowState.NewRow;
            _isFirstField = true;
        }
        public char Delimiter
        {
            get
            {
                return _Delimiter;
            }
            set
            {
                _Delimiter = value;
            }
        }
        public string RecordTerminator
        {
            get
            {
                return _RecordTerminator;
            }
            set
            {
                _RecordTerminator = value;
            }
        }
        public string MetadataToken
        {
            get
            {
                return _MetadataToken;
            }
            set
            {
                _MetadataToken = value;
            }
        }
        public string HeaderToken
        {
            get
            {
                return _HeaderToken;
            }
            set
            {
                _HeaderToken = value;
            }
        }
        public bool QuoteAllFields
        {
            get
            {
                return _QuoteAllFields;
            }
            set
            {
                _QuoteAllFields = value;
            }
        }
        public bool QuoteStringFields
        {
            get
            {
                return _QuoteStringFields;
            }
            set
            {
                _QuoteStringFields = value;
            }
        }
        public string CommentToken
        {
            get
            {
                return _CommentToken;
            }
            set
            {
                _CommentToken = value;
            }
        }
        public bool IgnoreEmptyFields
        {
            get
            {
                return _IgnoreEmptyFields;
            }
            set
            {
                _IgnoreEmptyFields = value;
            }
        }
        public void AppendHeaderRow(string[] headerFields)
        {
            NewHeaderRow();

            foreach (string current in headerFields)
                AppendHeaderField(current);

            TerminateRow();
        }
        /// <summary>
        /// Writes one header row from the DataTable's column names, in column order.
        /// </summary>
        public void AppendHeaderRow(DataColumnCollection headerFields)
        {
            NewHeaderRow();

            foreach (DataColumn Current in headerFields)
                AppendHeaderField(Current.ColumnName);

            TerminateRow();
        }
        public void AppendDataRow(string[] dataFields)
        {
            NewDataRow();
            foreach(string current in dataFields)
                AppendDataField(current);
            TerminateRow();
        }
        /// <summary>
        /// Each value becomes text through ToString, so a DBNull value gives an empty field. A null
        /// element makes ToString throw, which leaves the row open with the fields written so far.
        /// </summary>
        public void AppendDataRow(object[] dataFields)
        {
            NewDataRow();
            foreach (object Current in dataFields)
                AppendDataField(RuntimeHelpers.GetObjectValue(Current).ToString());
            TerminateRow();
        }
        /// <summary>
        /// Writes a closed line made of the token, the key, '=' and the value; with the default ':'
        /// the pair Name/Test becomes ':Name=Test' followed by the terminator.
        /// </summary>
        public void AppendMetaDataRow(string key, string value)
        {
            TerminateRow();
            _SB.Append(MetadataToken);
            _SB.Append(key);
            _SB.Append("=");
            _SB.Append(value);
            // Marks the row as open so the following TerminateRow adds the terminator; left at
            // NewRow it would add nothing, and the next row would run on in the same line.
            _RowState = EnumRowState.MetaDataRow;
            TerminateRow();
        }
        public void NewHeaderRow()
        {
            // Closes any open row first, so a half-written row is not joined to this header.
            TerminateRow();
            // The header token starts the line before any field, so with the default ':' both
            // header and metadata lines begin with ':'.
            _SB.Append(HeaderToken);
            _RowState = EnumRowState.HeaderRow;
        }
        public void NewDataRow()
        {
            // No prefix is written for data rows. An empty field array therefore yields just the
            // terminator as an empty line.
            TerminateRow();
            _RowState = EnumRowState.DataRow;
        }
        public void TerminateRow()
        {
            // A terminator is added only if a row is open, so repeated calls add
            // nothing.
            if (_RowState != EnumRowState.NewRow)
            {
                _SB.Append(RecordTerminator);
                _RowState = EnumRowState.NewRow;
                // Resetting this makes the next row's first field start without a delimiter.
                _isFirstField = true;
            }
        }
        public void AppendHeaderField(string headerField)
        {
            // Callers must open a header row first, with NewHeaderRow or AppendHeaderRow, or this
            // throws.
            if(_RowState != EnumRowState.HeaderRow)
            {
				throw new InvalidOperationException("can not append an header fields to non header rows");
            }
            // The delimiter goes before every field but the first, even one that is then skipped
            // as empty, so the column count is kept.
            if (!_isFirstField)
                _SB.Append(Delimiter);

            // Field text is skipped only when it is null or empty and IgnoreEmptyFields is set.
            // With QuoteAllFields on, the fields a, empty, b give "a";"";"b", but with
            // IgnoreEmptyFields also on they give "a";;"b".
            if (!string.IsNullOrEmpty(headerField) | !IgnoreEmptyFields)
            {
                // QuoteAllFields wraps every written field in double quotes. QuoteStringFields
                // alone wraps only text that Visual Basic's IsNumeric rejects, so 12 stays bare
                // and abc becomes "abc".
                if ((QuoteAllFields || (QuoteStringFields & !Versioned.IsNumeric(headerField))))
                {
                    _SB.Append("\"" + headerField + "\"");
                }
                else
                {
                    _SB.Append(headerField);
                }
            }
            _isFirstField = false;
        }
        public void AppendDataField(string DataField)
        {
            // Same delimiter, empty-field and quoting rules as AppendHeaderField, but allowed only
            // inside a row opened by NewDataRow or AppendDataRow.
            if (_RowState != EnumRowState.DataRow)
            {
                throw new InvalidOperationException("can not append an data fields to non data rows");
            }
            if (!_isFirstField)
                _SB.Append(Delimiter);

            if (!string.IsNullOrEmpty(DataField) | !IgnoreEmptyFields)
            {
                if ((QuoteAllFields || (QuoteStringFields & !Versioned.IsNumeric(DataField))))
                {
                    _SB.Append("\"" + DataField + "\"");
                }
                else
                {
                    _SB.Append(DataField);
                }
            }
            _isFirstField = false;
        }
        public void AppendComment(string Comment)
        {
            TerminateRow();
            _SB.Append(CommentToken);
            _SB.Append(Comment);
            // As with metadata, a non-NewRow state makes the closing TerminateRow end the comment
            // line.
            _RowState = EnumRowState.MetaDataRow;
            TerminateRow();
        }
        /// <summary>
        /// Returns everything built so far, including a row left open without its terminator.
        /// </summary>
        public string toString()
        {
            return _SB.ToString();
        }
        /// <summary>
        /// HeaderRow and DataRow each accept their own field kind, and MetaDataRow marks a metadata
        /// or comment line that is closed at once.
        /// </summary>
        public enum EnumRowState
        {
            NewRow = 0,
            HeaderRow = 1,
            DataRow = 2,
            MetaDataRow = 3
        }
    }
    /// <summary>
    /// Turns the Data table and the Metadata dictionary into one text block through
    /// CSVStringBuilder, passing on the same format options and recording failures in Exceptions.
    /// </summary>
    public class CSVStringWriter : IDisposable
    {
        private char _Delimiter;
        private string _RecordTerminator;
        private string _HeaderToken;
        private bool _WriteHeader;
        private string _MetadataToken;
        private bool _WriteMetadata;
        private bool _AbortOnFirstException;
        private bool _QuoteAllFields;
        private bool _QuoteStringFields;
        private bool _IgnoreEmptyFields;
        /// <summary>
        /// Written as key=value lines ahead of the header when WriteMetadata is set, in dictionary
        /// enumeration order.
        /// </summary>
        private Dictionary<string, string> _MetaData;
        private DataTable _Data;
        /// <summary>
        /// Failures gathered across every toString call; nothing here clears the list, so errors
        /// from earlier calls remain.
        /// </summary>
        private List<CSVStringWriter.CSVWriterException> _Exceptions;
        public char Delimiter
        {
            get
            {
                return _Delimiter;
            }
            set
            {
                _Delimiter = value;
            }
        }
        public string RecordTerminator
        {
            get
            {
                return _RecordTerminator;
            }
            set
            {
                _RecordTerminator = value;
            }
        }
        public string MetadataToken
        {
            get
            {
                return _MetadataToken;
            }
            set
            {
                _MetadataToken = value;
            }
        }
        public string HeaderToken
        {
            get
            {
                return _HeaderToken;
            }
            set
            {
                _HeaderToken = value;
            }
        }
        public bool WriteHeader
        {
            get
            {
                return _WriteHeader;
            }
            set
            {
                _WriteHeader = value;
            }
        }
        public bool WriteMetadata
        {
            get
            {
                return _WriteMetadata;
            }
            set
            {
                _WriteMetadata = value;
            }
        }
        public bool AbortOnFirstException
        {
            get
            {
                return _AbortOnFirstException;
            }
            set
            {
                _AbortOnFirstException = value;
            }
        }
        public Dictionary<string, string> Metadata
        {
            get
            {
                return _MetaData;
            }
            set
            {
                _MetaData = value;
            }
        }
        public DataTable Data
        {
            get
            {
                return _Data;
            }
            set
            {
                _Data = value;
            }
        }
        public ReadOnlyCollection<CSVWriterException> Exceptions
        {
            get
            {
                // The wrapper is a read-only view over the live list, so it also shows errors
                // added after it was obtained.
                return new ReadOnlyCollection<CSVWriterException>(_Exceptions);
            }
        }
        public bool QuoteAllFields
        {
            get
            {
                return _QuoteAllFields;
            }
            set
            {
                _QuoteAllFields = value;
            }
        }
        public bool QuoteStringFields
        {
            get
            {
                return _QuoteStringFields;
            }
            set
            {
                _QuoteStringFields = value;
            }
        }
        public bool IgnoreEmptyFields
        {
            get
            {
                return _IgnoreEmptyFields;
            }
            set
            {
                _IgnoreEmptyFields = value;
            }
        }
        /// <summary>
        /// Same format defaults as CSVStringBuilder, plus header and metadata output turned on and
        /// errors collected rather than thrown.
        /// </summary>
        public CSVStringWriter()
        {
            _Delimiter = ';';
            _RecordTerminator = "\r\n";
            _HeaderToken = ":";
            _WriteHeader = true;
            _MetadataToken = ":";
            _WriteMetadata = true;
            _AbortOnFirstException = false;
            _QuoteAllFields = false;
            _QuoteStringFields = false;
            _IgnoreEmptyFields = false;
            _MetaData = new Dictionary<string, string>();
            _Data = new DataTable();
            _Exceptions = new List<CSVStringWriter.CSVWriterException>();
        }
        public CSVStringWriter(System.Data.DataTable data)
        {
            _Delimiter = ';';
            _RecordTerminator = "\r\n";
            _HeaderToken = ":";
            _WriteHeader = true;
            _MetadataToken = ":";
            _WriteMetadata = true;
            _AbortOnFirstException = false;
            _QuoteAllFields = false;
            _QuoteStringFields = false;
            _IgnoreEmptyFields = false;
            _MetaData = new Dictionary<string, string>();
            _Data = new DataTable();
			_Exceptions = new List<CSVStringWriter.CSVWriterException>();
			// The given table is kept as the Data value, and Dispose will dispose it.
			_Data = data;
        }
        /// <summary>
        /// Formats the table held in Data.
        /// </summary>
        public object toString()
        {
            return this.toString(_Data);
        }
		public string toString(DataTable Data)
		{
			// Counts rows written successfully, metadata and header included. A failing row does
			// not advance it, so the number stored with an error is the count of rows completed
			// before that row.
			int line = 0;

			// Each call builds into a new builder, so it starts from empty output and uses the
			// settings current at call time.
			CSVStringBuilder csv = new CSVStringBuilder()
			{
				Delimiter = this.Delimiter,
				HeaderToken = this.HeaderToken,
				MetadataToken = this.MetadataToken,
				QuoteAllFields =  this.QuoteAllFields,
				QuoteStringFields = this.QuoteStringFields,
				RecordTerminator = this.RecordTerminator,
				IgnoreEmptyFields = this.IgnoreEmptyFields
			};

			if (WriteMetadata)
            {
                //add the metadata
                foreach(string key in _MetaData.Keys)
                {
                    try
                    {
                        // Example: Metadata {Name: Test}, columns A and B and one row 1, x give
                        // ':Name=Test', ':A;B' and '1;x', each followed by the terminator.
                        csv.AppendMetaDataRow(key, _MetaData[key]);
                        line += 1;
                    }
                    catch (Exception ex)
                    {
                        HandleError(ex, line);
                    }
                }
            }
            try
            {
                // A header failure leaves the header row open; the first data row then closes it
                // before starting its own line.
                if (WriteHeader)
                {
                    //add the header
                    csv.AppendHeaderRow(Data.Columns);
                    line +=1;
                }
            }
            catch(Exception ex)
            {
                HandleError(ex, line);
            }

            //add the data fow by row
            foreach(DataRow current in Data.Rows)
            {
                try
                {
                    // If a field fails, the fields already appended stay in the output, and the
                    // next NewDataRow closes that partial line.
                    csv.AppendDataRow(current.ItemArray);
                    line += 1;
                }
                catch(Exception ex)
                {
                    HandleError(ex, line);
                }
            }

            // With AbortOnFirstException set, an error leaves this method by throwing, and the
            // built text is not returned.
            return csv.toString();
        }
        /// <summary>
        /// Handles an error, either aborting the operation or adding it to the exceptions collection
        /// </summary>
        /// <param name="ex">The exception to save</param>
        /// <param name="line">The line in which the exeption took place</param>
        private void HandleError(Exception ex, int line)
        {
            // Every failure, whatever the section, gets this same message, the original exception
            // as inner exception and the row count.
            CSVWriterException e = new CSVWriterException("the metadata could not be written", ex, line);
            _Exceptions.Add(e);
            // The exception is added to the list before it is thrown, so it stays in Exceptions
            // even when abort is on.
            if (AbortOnFirstException)
                throw e;
        }
        /// <summary>
        /// Carries the row count from toString in Line; the constructors without a line number
        /// leave it at zero.
        /// </summary>
        public class CSVWriterException : Exception
        {
            private int _Line;
            private string _LineText;
            public int Line
            {
                get
                {
                    return _Line;
                }
                set
                {
                    _Line = value;
                }
            }
            public CSVWriterException(string message)
                : base(message)
            { }
            public CSVWriterException(string message, Exception innerException)
                : base(message, innerException)
            { }
            public CSVWriterException(string message, Exception innerException, int Line)
                : base(message, innerException)
            {
                _Line = Line;
            }
        }
        #region IDisposable Support
        private bool disposedValue; // To detect redundant calls
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposedValue)
            {
                if (disposing)
                {
                    // Disposing the writer also disposes the DataTable in Data, including one the
                    // caller passed in.
                    if (_Data != null)
                        _Data.Dispose();
                }
            }
            // Set after the check, so a second Dispose call does nothing.
            this.disposedValue = true;
        }
        public void Dispose()
        {
            // Do not change this code.  Put cleanup code in Dispose(bool disposing) above.
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

    }
}
