using System;
using System.Collections.Generic;
using System.Data;
using System.Collections.ObjectModel;


namespace SeldaRio.Strings
{
    /// <summary>
    /// Parses a delimited string into a DataTable of string columns, collecting metadata lines into
    /// a dictionary and, unless AbortOnFirstException is set, recording per-line failures instead
    /// of stopping.
    /// </summary>
    public class CSVStringReader : IDisposable
    {
    
        /// <summary>
        /// Character used as Deliniter in the CSVString. Default is
        /// "<para>;</para>"
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>

        private char _Delimiter = ';';
        public char Delimiter {
            get { return _Delimiter; }
            set { _Delimiter = value; }
        }
        /// <summary>
        /// String used to seperate Data Records. Usually "<para>vbCr</para>" or "<para>vbCrLf</para>"
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private string _RecordTerminator = Environment.NewLine;
        public string RecordTerminator {
            get { return _RecordTerminator; }
            set { _RecordTerminator = value; }
        }

        /// <summary>
        /// Charater(s) used to mark a line as containing Metadata. Not to be used at the start of HeaderTokens.
        /// Default is ":"
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private string _MetadataToken = ":";
        public string MetadataToken {
            get { return _MetadataToken; }
            set { _MetadataToken = value; }
        }

        /// <summary>
        /// Character(s) used to mark a line as containing the Field Headers. Not to bes used at the start of
        /// MetaData Tokens. Default is ":"
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private string _HeaderToken = ":";
        public string HeaderToken {
            get { return _HeaderToken; }
            set { _HeaderToken = value; }
        }

        /// <summary>
        /// Specifies if the first line contains the Field Headers, or a line marked by the
        /// HeaderToken.
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private bool _HeaderIsFirstLine = false;
        public bool HeaderIsFirstLine {
            get { return _HeaderIsFirstLine; }
            set { _HeaderIsFirstLine = value; }
        }

        /// <summary>
        /// Do not parse lines marked by the MetaData Token
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private bool _IgnoreMetadata = false;
        public bool IgnoreMetadata {
            get { return _IgnoreMetadata; }
            set { _IgnoreMetadata = value; }
        }


        /// <summary>
        /// Exit parser and Throw Exception if an error occurred.
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private bool _AbortOnFirstException = false;
        public bool AbortOnFirstException {
            get { return _AbortOnFirstException; }
            set { _AbortOnFirstException = value; }
        }

        /// <summary>
        /// Throw Exception if a line contains more Fields than there are defined Headers
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private bool _BlockMoreColoumsThanHeaders = false;
        public bool BlockMoreColoumsThanHeaders {
            get { return _BlockMoreColoumsThanHeaders; }
            set { _BlockMoreColoumsThanHeaders = value; }
        }

        /// <summary>
        /// Throw Exception if Fields are found, and the number does not match the number of defined Headers
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private bool _BlockLessColoumsThanHeaders = false;
        public bool BlockLessColoumsThanHeaders {
            get { return _BlockLessColoumsThanHeaders; }
            set { _BlockLessColoumsThanHeaders = value; }
        }

        /// <summary>
        /// String(s) used to mark Lines as a Comment. These lines are skipped by the parser.
        /// Default is "//"
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private string _CommentToken = "//";
        public string CommentToken {
            get { return _CommentToken; }
            set { _CommentToken = value; }
        }

        /// <summary>
        /// Meta data found in the CSVString is retured here as a key/value pairs. 
        /// A Metadata line starts with the MetadataToken, the key is separated from the Value by "=" on the same line.
        /// Default is
        ///<para>:Key=assignedValue</para>
        ///</summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private Dictionary<string, string> _MetaData;
        public Dictionary<string, string> Metadata {
            get { return _MetaData; }
            set { _MetaData = value; }
        }

        /// <summary>
        /// This is the whole data in a DataTable structure.
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private System.Data.DataTable _Data;
        public System.Data.DataTable Data {
            get { return _Data; }
            set { _Data = value; }
        }

        /// <summary>
        /// A Collection of Exceptions thrown during lexical analysis of the CSV formatted String.
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        private List<CSVReaderException> _Exceptions;
        
        public ReadOnlyCollection<CSVReaderException> Exceptions {
            get { return new ReadOnlyCollection<CSVReaderException>(_Exceptions); }
        }

        /// <summary>
        /// Starts new Empty CSVReader with Defaults
        /// </summary>
        /// <remarks></remarks>
        public CSVStringReader()
        {

            // Both constructors reset every option here, so these values are the defaults whatever
            // the field initialisers say; note the record terminator becomes "\r\n" rather than
            // Environment.NewLine.
            _Delimiter = ';';
            _RecordTerminator = "\r\n";
            _MetadataToken = ":";
            _HeaderToken = ":";
            _HeaderIsFirstLine = false;
            _IgnoreMetadata = false;
            _AbortOnFirstException = false;
            _BlockMoreColoumsThanHeaders = false;
            _BlockLessColoumsThanHeaders = false;
            _CommentToken = "//";
            _QuoteFields = false;

            _MetaData = new Dictionary<string, string>();
            _Data = new DataTable();
            _Exceptions = new List<CSVReaderException>();
        }

        /// <summary>
        /// Uses the Passed Datatable, and Clears it.
        /// </summary>
        /// <param name="data">A reference to a DataTable that will be used (And cleared)</param>
        /// <remarks></remarks>
        public CSVStringReader(DataTable data) {

            _Delimiter = ';';
            _RecordTerminator = "\r\n";
            _MetadataToken = ":";
            _HeaderToken = ":";
            _HeaderIsFirstLine = false;
            _IgnoreMetadata = false;
            _AbortOnFirstException = false;
            _BlockMoreColoumsThanHeaders = false;
            _BlockLessColoumsThanHeaders = false;
            _CommentToken = "//";
            _QuoteFields = false;

            _MetaData = new  Dictionary<string, string>();
            _Data = new  DataTable();
            _Exceptions = new  List<CSVReaderException>();
            // The caller's table replaces the one just created, so the reader disposes the passed
            // table when it is disposed.
            _Data = data;
        }
        
        /// <summary>
        /// Filles the DataTable with the CSV Formatted String
        /// </summary>
        /// <param name="CSVString">A CSV Formatted String. Consult Project Documentaion for the Format Options</param>
        /// <returns>A reference to the filled DataTable</returns>
        /// <remarks></remarks>
        public DataTable fromString(string CSVString)
        {

            // Columns, rows, metadata and exceptions are all reset, so each call starts from
            // scratch and a reused reader keeps nothing from the previous string.
            _Data.Clear();
            _Data.Columns.Clear();
            _Data.Rows.Clear();
            _MetaData.Clear();
            _Exceptions.Clear();

            // Empty entries are dropped, so blank lines never produce rows and the index x counts
            // only non-empty lines, not lines of the source text.
            string[] Lines = CSVString.Split(new string[] { RecordTerminator }, StringSplitOptions.RemoveEmptyEntries);
            int RowsCount = -1;

            for (int x = 0, loopTo = Lines.Length - 1; x <= loopTo; x++)
            {
                try
                {
                    //is the line a Comment?
                    if (Lines[x].StartsWith(_CommentToken))
                        continue;

                        // is the line Metadata, and are we parsing ?
                        
                        
                        try {
                            // A line needs both the metadata token and an "=" to count as
                            // metadata; with the default tokens both ":" a header line containing
                            // "=" would be taken as metadata.
                            if (Lines[x].StartsWith(_MetadataToken) && Lines[x].Contains("="))
                            {
                                // Ignored metadata is still consumed here, so it never falls
                                // through to the header or data handling.
                                if (_IgnoreMetadata)
                                    continue;

                                // Only the first two parts are used, so for ":a=b=c" the value is
                                // "b" and "=c" is dropped; the key keeps the leading token, giving
                                // ":a".
                                string[] KeyValuePair = Lines[x].Split('=');

                                // Dictionary.Add throws on a repeated key, which is reported as a
                                // metadata parse error for that line.
                                _MetaData.Add(KeyValuePair[0], KeyValuePair[1]);
                                continue;
                            }
                        } catch (Exception ex) {
                            throw new CSVReaderException("The Metadata could not be parsed", ex, x, Lines[x]);
                        }
                    

                    RowsCount += 1;

                    //is the first line the Header, or a line containing the HeaderToken?
                    try {
                        // Only the first non-empty line that is neither comment nor metadata can
                        // be the header here.
                        if (_HeaderIsFirstLine & (RowsCount == 0))
                        {
                            string[] Headers = Lines[x].Split(_Delimiter);
                        
                            
                            // Column names come straight from the header line; a duplicate name
                            // makes Columns.Add throw, reported as a header parse error.
                            for (int y = 0, loopTo1 = Headers.Length - 1; y <= loopTo1; y++)
                                _Data.Columns.Add(Headers[y], typeof(string));
                            continue;
                        }
                        else if (!_HeaderIsFirstLine && Lines[x].StartsWith(_HeaderToken))
                        {

                            // The token is stripped before splitting, so ":A;B" yields columns "A"
                            // and "B".
                            string[] Headers = Lines[x].Remove(0, _HeaderToken.Length).Split(_Delimiter);
                            for (int y = 0, loopTo2 = Headers.Length - 1; y <= loopTo2; y++)
                                _Data.Columns.Add(Headers[y], typeof(string));
                            continue;
                        }
                    } catch ( Exception ex) {
                        throw new CSVReaderException("The Header could not be parsed", ex, x, Lines[x]);
                    }
                        

                    string[] Records = Lines[x].Split(_Delimiter);

                    // String.Split always returns at least one element, so this check never skips
                    // a line.
                    if (Records.Length == 0) continue;

                    // Extra fields add unnamed columns before the row is added, so later rows in
                    // the same call see the wider table.
                    if (Records.Length > _Data.Columns.Count)
                    {
                        if (_BlockMoreColoumsThanHeaders)
                            throw new CSVReaderException("There are more Fields, then defined Headers", null, x, Lines[x]);
                        
                        int i = _Data.Columns.Count;
                        for (int y = i, loopTo3 = Records.Length - 1; y <= loopTo3; y++)
                            _Data.Columns.Add();

                    } else if (Records.Length < _Data.Columns.Count)
                    {
                        if (_BlockLessColoumsThanHeaders)
                            throw new CSVReaderException("There are Fields missing to match the Headers", null, x, Lines[x]);
                    }

                    try
                    {
                        // Adding a string array fills columns in order; fewer fields leave the
                        // remaining columns null.
                        _Data.Rows.Add(Records);
                    } catch (Exception ex) {
                        throw new CSVReaderException("The Fields could not be parsed",
                            ex, x, Lines[x]);
                    }
                } catch (CSVReaderException ex) {
                    
                    // Both catch blocks share one rule: rethrow when aborting, otherwise record
                    // and carry on with the next line.
                    if (_AbortOnFirstException)
                        throw ex;
                    else
                        _Exceptions.Add(ex);
                } catch (Exception ex) {
                    // Wraps anything not already a CSVReaderException so every recorded failure
                    // carries its line index and text.
                    CSVReaderException cex = new CSVReaderException("an unknown error Occurred during Parsing", ex,  x, Lines[x]);

                    if (_AbortOnFirstException)
                        throw cex;
                    else
                        _Exceptions.Add(cex);
                }
            }
            return _Data;
        }

        [Serializable()]
        public class CSVReaderException : Exception
        {
            /// <summary>
            /// Index into the split, non-empty line array, not a line number in the source text.
            /// </summary>
            private int _Line;
            public int Line {
                get { return _Line; }
                set { _Line = value; }
            }


            private string _LineText;
            public string LineText {
                get { return _LineText; }
                set { _LineText = value; }
            }

            public CSVReaderException(string message) : base(message)
            {
                

            }

            public CSVReaderException(string message, Exception innerException): base(message, innerException)
            {

            }

            public CSVReaderException(string message, Exception innerException,
                int Line,
                string LineText) : base(message, innerException) {

                _Line = Line;
                _LineText = LineText;
            }


        }

        /// <summary>
        /// Set by the constructors but not read anywhere in fromString.
        /// </summary>
        private bool _QuoteFields;
        public bool QuoteFields {
            get { return _QuoteFields; }
            set { _QuoteFields = value; }
        }


        #region  IDisposable Support 
        // To detect redundant calls
        private bool disposedValue;

        // IDisposable
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposedValue)
            {
                if (disposing)
                {
                    // The table is disposed even when it was passed in by the caller.
                    if (_Data != null)
                        _Data.Dispose();
                }
            }
            this.disposedValue = true;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
