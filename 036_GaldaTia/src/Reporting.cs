/*
 * Detects bit changes in PLC variables, turns them into timestamped records, and writes them to a
 * SQL Server stored procedure over OLE DB, keeping a disk buffer so unsent records survive a
 * restart. The constructor connects to GP, opens the database and restores any buffered records.
 * GetConfigRows then reads and validates the XML configuration into ConfigRow values, and
 * AskForGpVariables turns those rows into Variable items inside GP groups and subscribes to their
 * value events. On the GP thread, each new value goes through Variable.CheckFlags, which compares
 * it with the previous value, finds every bit that went set or cleared, and calls AppendRecord to
 * queue a Message. ProcessMessageQueue runs on a second thread, drains the queue into the database
 * and from time to time serializes it to XML. The GP handle, the per-PLC counters, the queue, the
 * connection and the command are static and shared by both threads, and every queue access locks
 * on the queue object.
 */
using System;
using Velvibex.GaldaTia.GpClientIntf;
using Velvibex.GaldaTia.Types;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using System.IO;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using System.Data.OleDb;
using System.Data;
using System.Threading;

namespace GaldaTia
{
    /// <summary>
    /// The constructor overwrites the static fields that Variable and AppendRecord read, so a
    /// second instance would take over the first one's queue, connection and counters.
    /// </summary>
    public class Reporting
    {
        /// <summary>
        /// Used for logging, configuration paths, group lookup and the GP connection that
        /// FreeResources closes.
        /// </summary>
        private ApplicationIntf gp;
        /// <summary>
        /// Its message count and last message labels are set from ProcessMessageQueue.
        /// </summary>
        private MainForm mainForm;

        /// <summary>
        /// Static copy of the GP handle, so the nested Variable class and the static AppendRecord
        /// can log without an instance.
        /// </summary>
        private static ApplicationIntf staticGp;
        /// <summary>
        /// Maps a PLC number to the running count of bits that went set minus bits that went
        /// cleared. A key is added, starting at 0, the first time a valid row for that PLC is
        /// registered in AskForGpVariables.
        /// </summary>
        private static Dictionary<uint, int> plcs;
        /// <summary>
        /// Written by AppendRecord on the GP thread and drained by ProcessMessageQueue on the
        /// message thread. ReadMessageBuffer may replace the instance at startup.
        /// </summary>
        private static MessageQueue messageQueue;
        /// <summary>
        /// Opened once in OpenDatabase, closed and reopened by ProcessMessageQueue after a failed
        /// call, and closed in FreeResources.
        /// </summary>
        private static OleDbConnection dbConnection;
        public static string dbConnectionString = 
        @"Data Source=sqlhost.example\sqlexpress;Initial Catalog=GaldaTia;Integrated Security=True;Connection Timeout=15";

        /// <summary>
        /// A single stored-procedure command reused for every message. Its parameter values are
        /// overwritten before each execution, so only the message thread runs it.
        /// </summary>
        private static OleDbCommand sqlCommand;

        // Constants
        private const string moduleName = "GpSqlMsgArrayR.exe";
        /// <summary>
        /// Read once by OpenDatabase during construction, so changing it later does not affect the
        /// command.
        /// </summary>
        public string storedProcedureName = "al_new_action";
        public string configFile = "MsgArray.xml";
        /// <summary>
        /// Resolved against gp.ConfigPath in GetConfigRows. If that file is missing, CheckSchema
        /// skips validation and passes.
        /// </summary>
        public string configSchema = "MsgArray.xsd";
        /// <summary>
        /// Appended to gp.ConfigPath. The .udl file it points to holds the OLE DB connection
        /// settings.
        /// </summary>
        public string dbConnectionFile = @"..\..\USER_DAT\SQL\GP.udl";
        /// <summary>
        /// File name, inside gp.ConfigPath, where the pending queue is serialized.
        /// </summary>
        public string bufferFile = "eBuffer.xml";
        /// <summary>
        /// Setting this to false ends the ProcessMessageQueue loop after the current sleep, and any
        /// remaining messages are then written to the buffer file.
        /// </summary>
        public bool isMessageThreadRunning = true;
        /// <summary>
        /// Built once in the constructor and used by every buffer read, write and delete.
        /// </summary>
        private string bufferFilePath;

        // Performance analyze
        // There is 2 threads. One thread runs in method ProcessMessageQueue() and serializes messageQueue to HDD
        // and logs messages to MS SQL, other thread is the GP thread where variable values arrive in OnValue event and 
        // messages are created and stored to queue.
        private uint messageThreadIterations = 0;
        // Message thread will be checking message queue (and logging messages or serializing queue) every time this timeout from end of previous check happens.
        // If queue is empty nothing happens.
        public int messageThreadTimeout = 100;
        // Messages will be serialized every time this number of iterations of the loop is passed.
        public int serializationPeriod = 20;

        /// <summary>
        /// Order matters here: the static handle and a fresh queue exist before anything can log or
        /// enqueue, the database must open or construction fails, and only then is the buffer from
        /// a previous run loaded.
        /// </summary>
        public Reporting(ApplicationIntf gp, MainForm mainForm)
        {
            this.gp = gp;
            // Set first because any logging from Variable or AppendRecord goes through this static
            // copy.
            Reporting.staticGp = gp;
            this.mainForm = mainForm;
            plcs = new Dictionary<uint, int>();
            // ReadMessageBuffer replaces this empty queue only when a buffer file exists and
            // deserializes.
            messageQueue = new MessageQueue();

            this.gp.ConnectToGp();

            try
            {
                // GetDbConnectionString throws if the .udl file cannot be read, and OpenDatabase
                // throws if the connection fails. Both cases are logged and rethrown, so no
                // half-built Reporting is returned.
                OpenDatabase(GetDbConnectionString());
            }
            catch (Exception ex)
            {
                this.gp.Log("Error opening database in " + moduleName + " in Reporting.OpenDatabase(): " + ex.Message, 17);
                throw;
            }

            // The parts are joined by plain concatenation, so ConfigPath needs a trailing
            // separator for the file to land inside that folder.
            bufferFilePath = gp.ConfigPath + bufferFile;
            ReadMessageBuffer();
        }

        /// <summary>
        /// Every exception is swallowed, and if Close throws, DisconnectFromGp is skipped. Stop the
        /// message thread first, or its reconnect branch may reopen the connection.
        /// </summary>
        public void FreeResources()
        {
            try
            {
                dbConnection.Close();
                gp.DisconnectFromGp();
            }
            catch { }
        }

        /// <summary>
        /// Restores the messages saved by an earlier run. Without a file, the queue stays as the
        /// constructor made it.
        /// </summary>
        private void ReadMessageBuffer()
        {
            if (File.Exists(bufferFilePath))
            {
                XmlSerializer mySerializer = new XmlSerializer(typeof(MessageQueue));
                TextReader myReader = new StreamReader(bufferFilePath);
                try
                {
                    messageQueue = (MessageQueue)mySerializer.Deserialize(myReader);
                }
                catch (Exception ex)
                {
                    gp.Log("Error reading message buffer (" + bufferFilePath + ") in " + moduleName + " in Reporting.ReadMessageBuffer(): " + ex.Message, 17);
                    // A corrupt buffer is logged and dropped, and the node starts with an empty
                    // queue. The file stays on disk until ProcessMessageQueue deletes it once the
                    // queue empties.
                    messageQueue = new MessageQueue();
                }
                finally
                {
                    // Closed in every case so the file is not held open when WriteMessageBuffer or
                    // File.Delete touch it later.
                    myReader.Close();
                }
            }
        }

        /// <summary>
        /// Builds the one reusable stored-procedure command and opens the shared connection. Any
        /// exception goes up to the constructor.
        /// </summary>
        private void OpenDatabase(string connectionString)
        {
            dbConnection = new OleDbConnection(connectionString);

            sqlCommand = new OleDbCommand();
            sqlCommand.CommandText = storedProcedureName;
            sqlCommand.CommandType = CommandType.StoredProcedure;
            sqlCommand.Connection = dbConnection;
            // The parameters are created with placeholder values and are found by name in
            // SetArgumentsForSqlCommand, which sets the real values before each call.
            sqlCommand.Parameters.AddWithValue("time", DbType.DateTime);
            sqlCommand.Parameters.AddWithValue("source", DbType.String);
            sqlCommand.Parameters.AddWithValue("algrp", DbType.Int32);
            sqlCommand.Parameters.AddWithValue("operand", DbType.String);
            sqlCommand.Parameters.AddWithValue("action", DbType.Byte);

            // Opened last, after the command is set up, so a failed open leaves the command built
            // but unusable.
            dbConnection.Open();
        }

        /// <summary>
        /// Returns "FILE NAME = " plus the .udl path, which makes the OLE DB provider read the
        /// connection settings from that file. Reading the file first makes a missing or unreadable
        /// file throw here.
        /// </summary>
        private string GetDbConnectionString()
        {
            string dbConnectionFilePath = gp.ConfigPath + dbConnectionFile;
            string fileContent = "";
            StreamReader dbConnectionFileReader = new StreamReader(dbConnectionFilePath);
            try
            {
                fileContent = dbConnectionFileReader.ReadToEnd();
            }
            finally
            {
                dbConnectionFileReader.Close();
            }
            return "FILE NAME = " + dbConnectionFilePath;
        }

        /// <summary>
        /// Returns true without validating when either name is null or empty or either file is
        /// missing. It returns false only when the validating read raises an error.
        /// </summary>
        private bool CheckSchema(string configFile, string configSchema)
        {
            bool valid = true;
            if (configSchema != null && configSchema != "" && configFile != null && configFile != "")
            {
                if (File.Exists(configFile) && File.Exists(configSchema))
                {
                    XmlReaderSettings settings = new XmlReaderSettings();
                    settings.Schemas.Add(null, configSchema);
                    settings.ValidationType = ValidationType.Schema;

                    XmlReader reader = XmlReader.Create(configFile, settings);
                    try
                    {
                        // Reading the whole document is what runs validation. With no validation
                        // handler registered, the first schema violation or XML error is thrown
                        // and caught below.
                        while (reader.Read()) { }
                    }
                    catch (Exception ex)
                    {
                        gp.Log("Error in " + moduleName + " in Reporting.CheckSchema() while parsing config file (" + configFile + ") and checking its schema (" + configSchema + "): " + ex.Message, 17);
                        valid = false;
                    }
                    finally
                    {
                        reader.Close();
                    }
                }
            }
            return valid;
        }

        /// <summary>
        /// Returns null if the file is missing, fails the schema check or does not load. Otherwise
        /// it returns an ArrayList of ConfigRow, which is empty when there are no row elements. A
        /// row that fails conversion is logged and skipped, so the other rows still load.
        /// </summary>
        public ArrayList GetConfigRows(string configFilePath)
        {
            if (configFilePath == null || configFilePath == "" || !File.Exists(configFilePath))
            {
                gp.Log("Error opening config file (" + configFilePath + ") in " + moduleName + " in Reporting.GetConfigRows(): Config file doesn't exist!", 17);
                return null;
            }
            if (!CheckSchema(configFilePath, gp.ConfigPath + configSchema))
                return null;
            XDocument configDocument;
            try
            {
                configDocument = XDocument.Load(configFilePath);
            }
            catch (Exception ex)
            {
                gp.Log("Error opening config file (" + configFilePath + ") in " + moduleName + " in Reporting.GetConfigRows(): " + ex.Message, 17);
                return null;
            }

            IEnumerable<XElement> rows;
            try
            {
                // Matches row elements at any depth, not only direct children of the root.
                rows = from item in configDocument.Descendants("row")
                       select item;
            }
            catch (Exception ex)
            {
                gp.Log("Error reading config file (" + configFilePath + ") in " + moduleName + " in Reporting.GetConfigRows(): " + ex.Message, 17);
                return null;
            }

            ArrayList configRows = new ArrayList();
            if (rows != null)
            {
                foreach (XElement row in rows)
                {
                    try
                    {
                        AddTransformedConfigRow(configRows, row);
                    }
                    catch (Exception ex)
                    {
                        gp.Log("Error reading config parameters of " + row.Element("VARITEM").Value + " (" + configFilePath + ") in " + moduleName + " in Reporting.GetConfigRows(): " + ex.Message, 17);
                    }
                }
            }

            return configRows;
        }

        /// <summary>
        /// Checks one row element and appends a ConfigRow, throwing on the first bad field. A
        /// missing element fails at .Value, and a non-numeric code fails in int.Parse. Either way
        /// the caller logs the exception and the row is left out.
        /// </summary>
        private void AddTransformedConfigRow(ArrayList configRows, XElement row)
        {
            string groupAndName = row.Element("VARITEM").Value;
            // The value needs exactly one colon with text on both sides. For example, "Tank:Level"
            // gives group "Tank" and name "Level", while "Level", ":Level" and "a:b:c" are
            // rejected.
            if (!groupAndName.Contains(":") || groupAndName.StartsWith(":") || groupAndName.EndsWith(":")
                || groupAndName.IndexOf(":") != groupAndName.LastIndexOf(":"))
            {
                throw new Exception("VARITEM must look like this: [groupname]:[variablename].");
            }
            string group = groupAndName.Substring(0, groupAndName.LastIndexOf(":"));
            string name = groupAndName.Substring(groupAndName.LastIndexOf(":") + 1);

            string type = "";
            // These type letters are what Variable dispatches on in Initialize, CheckFlags and
            // IsValid.
            switch (int.Parse(row.Element("VARTYPE").Value))
            {
                case 0:
                    type = "B";
                    break;
                case 1:
                    type = "G";
                    break;
                case 4:
                    type = "D";
                    break;
                default:
                    throw new Exception("VARTYPE must be 0, 1, or 4.");
            }

            string rType = "";
            // ST makes Variable read Operand as a letter, byte and bit address, and NR reads it as
            // a decimal offset.
            if (int.Parse(row.Element("USE_OPERAND").Value) == 1) rType = "ST";
            else if (int.Parse(row.Element("USE_OPERAND").Value) == 0) rType = "NR";
            else throw new Exception("USE_OPERAND must be 0 or 1.");

            string bits = "";
            string rounds = "";
            // The two strings become Variable.Bits, the group size, and Variable.Rounds, the step
            // between groups, which HandleOperandInt uses to number bits. Code 0 gives 0 and 0,
            // which InitNumeric raises to 1 and 1.
            switch (int.Parse(row.Element("COUNTTYPE").Value))
            {
                case 0:
                    bits = "0";
                    rounds = "0";
                    break;
                case 1:
                    bits = "8";
                    rounds = "10";
                    break;
                case 2:
                    bits = "16";
                    rounds = "100";
                    break;
                default:
                    throw new Exception("COUNTTYPE must be 0, 1, or 2.");
            }

            // Only checked here. The string passes through and is parsed into Variable.Inverse in
            // AskForGpVariables.
            if (int.Parse(row.Element("BIT_INVERSE").Value) != 1 && int.Parse(row.Element("BIT_INVERSE").Value) != 0)
            {
                throw new Exception("BIT_INVERSE must be 0 or 1.");
            }

            // AL_GROUP fills the plcNo slot and OFFSET fills the operand slot. BYTECOUNT and
            // BIT_MASK are not checked here, and a bad value fails later in AskForGpVariables.
            configRows.Add(new ConfigRow(group, name, type, row.Element("BYTECOUNT").Value, rType, row.Element("AL_GROUP").Value, row.Element("OFFSET").Value,
                bits, rounds, row.Element("BIT_MASK").Value, row.Element("BIT_INVERSE").Value));
        }

        /// <summary>
        /// Turns each ConfigRow into a subscribed Variable. A row that fails parsing or validation
        /// is logged and skipped, and a null list does nothing.
        /// </summary>
        public void AskForGpVariables(ArrayList configFileRows)
        {
            if (configFileRows == null)
                return;
            for (int i = 0; i < configFileRows.Count; i++)
            {
                ConfigRow row = (ConfigRow)configFileRows[i];
                try
                {
                    Variable var = new Variable();
                    var.ItemName = row.name;
                    var.Mode = ItemMode.All;
                    var.Value = null;
                    var.Type = row.type;
                    var.Bytecount = uint.Parse(row.bytecount);
                    var.RType = row.rType;
                    var.PlcNo = uint.Parse(row.plcNo);
                    var.Operand = row.operand;
                    var.Bits = uint.Parse(row.bits);
                    var.Rounds = uint.Parse(row.rounds);
                    // Parsed as int and then cast, so "-1" becomes 0xFFFFFFFF and "255" becomes
                    // 0xFF. Text above int.MaxValue fails to parse, and the row is skipped.
                    var.Mask = (uint)int.Parse(row.mask);
                    var.Inverse = uint.Parse(row.inverse);

                    // Initialize must run first, because IsValid reads op, Bits and Rounds, which
                    // InitString and InitNumeric set or adjust.
                    if (var.Initialize() == 0 && var.IsValid())
                    {
                        // Rows that share a group name end up in one GP group. The group is
                        // created in AskForItems mode only when it does not exist yet.
                        ItemGroup group = gp.GetGroupByName(row.group);
                        if (group == null)
                        {
                            group = new ItemGroup();
                            group.GroupName = row.group;
                            group.Mode = ItemGroupMode.AskForItems;
                            gp.Groups.Add(group);
                        }
                        group.Items.Add(var);

                        // The first valid row for a PLC number creates its counter and queues an
                        // "F" record with an empty operand. Later rows for the same PLC add
                        // nothing.
                        if (!plcs.ContainsKey(uint.Parse(row.plcNo)))
                        {
                            plcs.Add(uint.Parse(row.plcNo), 0);
                            AppendRecord(uint.Parse(row.plcNo), "", "F", null, null, null, null);
                        }

                        // Subscribed last, so only variables that passed both checks and joined a
                        // group reach CheckFlags.
                        var.OnValue += new EventHandler(Reporting_OnValue);
                    }
                }
                catch (Exception ex)
                {
                    gp.Log("Error creating variable " + row.group + "." + row.name + " in " + moduleName + " in Reporting.AskForGpVariables(): " + ex.Message, 17);
                }
            }
        }

        /// <summary>
        /// Runs on the GP thread for each new value. Any exception from CheckFlags, such as a
        /// failed cast of Value, is logged here and not passed back to GP.
        /// </summary>
        void Reporting_OnValue(object sender, EventArgs e)
        {
            try
            {
                ((Variable)sender).CheckFlags();
            }
            catch (Exception ex)
            {
                gp.Log("Error checking flags of " + ((Variable)sender).Group.GroupName + "." + ((Variable)sender).ItemName + " in Reporting.Variable.CheckFlags(): " + ex.Message, 17);
            }
        }

        /// <summary>
        /// A GP value item together with its decoded configuration and the last value seen.
        /// PreviousValue is a uint for types B and G and a byte array for type D, and it is
        /// compared with each new Value to find changed bits.
        /// </summary>
        private class Variable : ValueItem
        {
            public object PreviousValue { get; set; }
            public string Type { get; set; }
            public uint Bytecount { get; set; }
            public string RType { get; set; }
            public uint PlcNo { get; set; }
            public string Operand { get; set; }
            public uint Bits { get; set; }
            public uint Rounds { get; set; }
            public uint Mask { get; set; }
            public uint Inverse { get; set; }

            /// <summary>
            /// The operand letter, or 'X' when an ST operand could not be decoded. IsValid rejects
            /// 'X'.
            /// </summary>
            private char op;
            /// <summary>
            /// Byte number decoded from an ST operand.
            /// </summary>
            private uint nr;
            /// <summary>
            /// Bit within that byte, from 0 to 7, decoded from an ST operand.
            /// </summary>
            private uint bit;
            /// <summary>
            /// Decimal offset decoded from an NR operand, added to every number that
            /// HandleOperandInt produces.
            /// </summary>
            private uint offs;

            /// <summary>
            /// Returns 0 when RType is ST or NR and Type is B, D or G, and 1 otherwise, logging
            /// each problem. Both checks index RType[1] and Type[0], so they rely on the strings
            /// that AddTransformedConfigRow produces.
            /// </summary>
            public int Initialize()
            {
                int errNr = 0;
                if (RType[0] == 'S' && RType[1] == 'T') InitString();
                else if (RType[0] == 'N' && RType[1] == 'R') InitNumeric();
                else
                {
                    staticGp.Log("Error in " + moduleName + " in Reporting.Variable.Initialize(): invalid message type '" + this.RType + "' of " + base.Group.GroupName + "." + base.ItemName, 17);
                    errNr = 1;
                }
                if (Type[0] != 'B' && Type[0] != 'D' && Type[0] != 'G')
                {
                    staticGp.Log("Error in " + moduleName + " in Reporting.Variable.Initialize(): invalid type '" + this.Type + "' of " + base.Group.GroupName + "." + base.ItemName, 17);
                    errNr = 1;
                }
                return errNr;
            }

            /// <summary>
            /// Decodes an address such as " e12.3 " into op 'E', nr 12 and bit 3. The operand is
            /// trimmed and upper-cased first. An empty operand throws at index 0, and
            /// AskForGpVariables logs that exception.
            /// </summary>
            private void InitString()
            {
                op = 'X';
                nr = 0;
                bit = 0;
                int pointIndex;
                string casedOperand = Operand.Trim().ToUpper();
                // Only an operand that starts with a letter from A to Z is decoded, and anything
                // else leaves op as 'X'.
                if (!(casedOperand[0] < 'A') && !(casedOperand[0] > 'Z'))
                {
                    pointIndex = casedOperand.IndexOf(".");
                    if (pointIndex > -1 && pointIndex == casedOperand.LastIndexOf("."))
                    {
                        try
                        {
                            // The bit is read from the one character after the dot, so "E12.34"
                            // gives bit 3. An empty or non-numeric part returns with op 'X'.
                            nr = uint.Parse(casedOperand.Substring(1, pointIndex - 1));
                            bit = uint.Parse(casedOperand.Substring(pointIndex + 1, 1));
                        }
                        catch
                        {
                            op = 'X';
                            return;
                        }
                        // Bits from 8 to 9 leave op as 'X', so IsValid rejects the variable.
                        if (bit < 8)
                        {
                            op = casedOperand[0];
                        }
                    }
                }
            }

            /// <summary>
            /// A non-numeric Operand sets Rounds to 0 and Bits to 8, so the Rounds &gt;= Bits check
            /// in IsValid fails and the variable is dropped. A zero Bits or Rounds from count type
            /// 0 is raised to 1, which numbers the bits straight through: offset plus bit index.
            /// </summary>
            private void InitNumeric()
            {
                offs = 0;
                try
                {
                    offs = uint.Parse(Operand);
                }
                catch
                {
                    this.Rounds = 0;
                    this.Bits = 8;
                    return;
                }
                if (Bits == 0) Bits = 1;
                if (Rounds == 0) Rounds = 1;
            }

            /// <summary>
            /// The first call seeds PreviousValue with the inactive state, which is all zero bits
            /// after inversion, so a first value that is already inactive produces no record. When
            /// a value differs, the edge check runs before PreviousValue is updated, because the
            /// edge check reads the old value.
            /// </summary>
            public void CheckFlags()
            {
                if (Type[0] == 'B')
                {
                    if (PreviousValue == null)
                    {
                        // A seed of 1 with Inverse set becomes 0 once CheckFlagsBool inverts it.
                        if (Inverse == 0) PreviousValue = (uint)0;
                        else PreviousValue = (uint)1;
                    }
                    // Value must be a boxed int here. Any other type throws, and Reporting_OnValue
                    // logs it.
                    if ((int)Value != (int)(uint)PreviousValue)
                    {
                        CheckFlagsBool();
                        PreviousValue = (uint)(int)Value;
                    }
                }
                else if (Type[0] == 'G')
                {
                    if (PreviousValue == null)
                    {
                        if (Inverse == 0) PreviousValue = (uint)0;
                        else PreviousValue = (uint)(Math.Pow(256, Bytecount)) - 1;
                    }
                    if ((int)Value != (int)(uint)PreviousValue)
                    {
                        CheckFlagsInt();
                        PreviousValue = (uint)(int)Value;
                    }
                }
                else if (Type[0] == 'D')
                {
                    // A null block is ignored, and the previous value stays as it was.
                    if (Value == null)
                        return;
                    if (PreviousValue == null)
                    {
                        // The seed takes the length of the first value received. When Inverse is
                        // set, it is filled with 255 so that the inverted seed is all zeros.
                        this.PreviousValue = new Byte[((Byte[])Value).Length];
                        if (Inverse == 0) ((Byte[])PreviousValue).Initialize();
                        else { for (int i = 0; i < ((Byte[])PreviousValue).Length; i++) ((Byte[])PreviousValue)[i] = 255; }
                    }
                    // Arrays of different lengths count as changed.
                    if (!Reporting.IsByteArraysEqual((Byte[])Value, (Byte[])PreviousValue))
                    {
                        CheckFlagsByteBlock();
                        // Cloned so the stored copy is separate from the array held in Value.
                        PreviousValue = (Byte[])((Byte[])Value).Clone();
                    }
                }
            }


            /// <summary>
            /// With Inverse set, both the old and new values have 0 and 1 swapped before
            /// comparison. A change from 0 to 1 then gives a "K" record and raises the PLC counter,
            /// and 1 to 0 gives a "G" record and lowers it. The logged values are the raw,
            /// uninverted ones.
            /// </summary>
            private void CheckFlagsBool()
            {
                uint val = (uint)(int)Value;
                if (Inverse == 1)
                {
                    // Only 0 and 1 are swapped. Any other value stays as it is and never matches
                    // either edge.
                    if (val == 0) val = 1; else if (val == 1) val = 0;
                }
                uint prevVal = (uint)PreviousValue;
                if (Inverse == 1)
                {
                    if (prevVal == 0) prevVal = 1; else if (prevVal == 1) prevVal = 0;
                }

                if (val == 1 && prevVal == 0)
                {
                    if (RType[0] == 'N' && RType[1] == 'R')
                    {
                        Reporting.AppendRecord(PlcNo, HandleOperandInt(0), "K", Group.GroupName, ItemName, ((uint)PreviousValue).ToString(), ((uint)(int)Value).ToString());
                    }
                    else if (RType[0] == 'S' && RType[1] == 'T')
                    {
                        Reporting.AppendRecord(PlcNo, HandleOperandStr(0), "K", Group.GroupName, ItemName, ((uint)PreviousValue).ToString(), ((uint)(int)Value).ToString());
                    }
                    // The key exists because AskForGpVariables adds it before subscribing to
                    // OnValue.
                    Reporting.plcs[PlcNo]++;
                }
                else if (val == 0 && prevVal == 1)
                {
                    if (RType[0] == 'N' && RType[1] == 'R')
                    {
                        Reporting.AppendRecord(PlcNo, HandleOperandInt(0), "G", Group.GroupName, ItemName, ((uint)PreviousValue).ToString(), ((uint)(int)Value).ToString());
                    }
                    else if (RType[0] == 'S' && RType[1] == 'T')
                    {
                        Reporting.AppendRecord(PlcNo, HandleOperandStr(0), "G", Group.GroupName, ItemName, ((uint)PreviousValue).ToString(), ((uint)(int)Value).ToString());
                    }
                    Reporting.plcs[PlcNo]--;
                }
            }


            /// <summary>
            /// Inverts and masks both values, then walks Bytecount * 8 bits and queues one record
            /// per changed bit. For example, with Mask 0xFFFF and Inverse 0, a change from 0x0001
            /// to 0x0005 changes only bit 2, which gives one "K" with HandleOperandInt(2).
            /// </summary>
            private void CheckFlagsInt()
            {
                uint i, j;
                uint val = (uint)(int)Value;
                // Inverse is 0 or 1, so this XOR does nothing or flips every bit of the value's
                // width. With Bytecount 2, it flips 0xFFFF.
                val ^= Inverse * ((uint)(Math.Pow(256, Bytecount)) - 1);
                // Bits cleared in Mask are zero in both values, so they never produce a record.
                val &= Mask;
                uint prevVal = (uint)PreviousValue;
                prevVal ^= Inverse * ((uint)(Math.Pow(256, Bytecount)) - 1);
                prevVal &= Mask;

                // All Bytecount * 8 bits of the value are scanned.
                // j is the single-bit mask for bit i.
                for (i = 0, j = 1; i < Bytecount * 8; i++, j <<= 1)
                {
                    if ((val & j) != 0 && (prevVal & j) == 0)
                    {
                        if (RType[0] == 'N' && RType[1] == 'R')
                        {
                            Reporting.AppendRecord(PlcNo, HandleOperandInt(i), "K", Group.GroupName, ItemName, ((uint)PreviousValue).ToString(), ((uint)(int)Value).ToString());
                        }
                        else if (RType[0] == 'S' && RType[1] == 'T')
                        {
                            Reporting.AppendRecord(PlcNo, HandleOperandStr(i), "K", Group.GroupName, ItemName, ((uint)PreviousValue).ToString(), ((uint)(int)Value).ToString());
                        }
                        Reporting.plcs[PlcNo]++;
                    }
                    else if ((val & j) == 0 && (prevVal & j) != 0)
                    {
                        if (RType[0] == 'N' && RType[1] == 'R')
                        {
                            Reporting.AppendRecord(PlcNo, HandleOperandInt(i), "G", Group.GroupName, ItemName, ((uint)PreviousValue).ToString(), ((uint)(int)Value).ToString());
                        }
                        else if (RType[0] == 'S' && RType[1] == 'T')
                        {
                            Reporting.AppendRecord(PlcNo, HandleOperandStr(i), "G", Group.GroupName, ItemName, ((uint)PreviousValue).ToString(), ((uint)(int)Value).ToString());
                        }
                        Reporting.plcs[PlcNo]--;
                    }
                }
            }

            /// <summary>
            /// Walks the first byteCount bytes one bit at a time and queues one record per changed
            /// bit. Each record carries the full old and new blocks as hex strings.
            /// </summary>
            private void CheckFlagsByteBlock()
            {
                uint p = 0;
                // Cloned so the inversion below changes neither Value nor PreviousValue.
                Byte[] val = (Byte[])((Byte[])Value).Clone();
                Byte[] prevVal = (Byte[])((Byte[])PreviousValue).Clone();
                // Takes the smallest of the configured count and the two array lengths, so a
                // shorter block never goes out of range.
                uint byteCount = new uint[] { Bytecount, (uint)val.Length, (uint)prevVal.Length }.Min();
                byte k = 0, l = 0;
                for (int i = 0; i < byteCount; i++)
                {
                    // Inverse * uint.MaxValue cut to a byte is 0xFF for Inverse 1 and 0 for
                    // Inverse 0.
                    val[i + l] ^= (byte)(Inverse * uint.MaxValue);
                    prevVal[i + k] ^= (byte)(Inverse * uint.MaxValue);

                    // j goes 1, 2, 4 up to 128, and shifting 128 wraps the byte to 0, which ends
                    // the loop. p counts bits across the whole block, so bit 3 of byte 2 gives p =
                    // 19.
                    for (byte j = 1; j > 0; j <<= 1, p++)
                    {
                        if ((val[i + l] & j) != 0 && (prevVal[i + k] & j) == 0)
                        {
                            if (RType[0] == 'N' && RType[1] == 'R')
                            {
                                Reporting.AppendRecord(PlcNo, HandleOperandInt(p), "K", Group.GroupName, ItemName, ConvertByteArrayToHexString((Byte[])PreviousValue), ConvertByteArrayToHexString((Byte[])Value));
                            }
                            else if (RType[0] == 'S' && RType[1] == 'T')
                            {
                                Reporting.AppendRecord(PlcNo, HandleOperandStr(p), "K", Group.GroupName, ItemName, ConvertByteArrayToHexString((Byte[])PreviousValue), ConvertByteArrayToHexString((Byte[])Value));
                            }
                            Reporting.plcs[PlcNo]++;
                        }
                        else if ((val[i + l] & j) == 0 && (prevVal[i + k] & j) != 0)
                        {
                            if (RType[0] == 'N' && RType[1] == 'R')
                            {
                                Reporting.AppendRecord(PlcNo, HandleOperandInt(p), "G", Group.GroupName, ItemName, ConvertByteArrayToHexString((Byte[])PreviousValue), ConvertByteArrayToHexString((Byte[])Value));
                            }
                            else if (RType[0] == 'S' && RType[1] == 'T')
                            {
                                Reporting.AppendRecord(PlcNo, HandleOperandStr(p), "G", Group.GroupName, ItemName, ConvertByteArrayToHexString((Byte[])PreviousValue), ConvertByteArrayToHexString((Byte[])Value));
                            }
                            Reporting.plcs[PlcNo]--;
                        }
                    }
                }
            }

            /// <summary>
            /// Adds the bit index to the start address in bits and splits the sum back into byte
            /// and bit. With op 'E', nr 12, bit 3 and bitNr 6: 6 + 96 + 3 = 105, which is byte 13,
            /// bit 1, giving "E   13.1" (the byte is padded to 5 characters).
            /// </summary>
            private string HandleOperandStr(uint bitNr)
            {
                uint fullNr = bitNr + nr * 8 + bit;
                uint byteNr = (uint)(fullNr / 8);
                uint bitInByteNr = fullNr % 8;
                return op.ToString() + byteNr.ToString().PadLeft(5, ' ') + "." + bitInByteNr.ToString();
            }

            /// <summary>
            /// Splits the bit index into groups of Bits and steps Rounds per group from offs. With
            /// Bits 8, Rounds 10, offs 100 and bitNr 11, the result is group 1 and index 3, so 1*10
            /// + 3 + 100 = 113, right-aligned in 8 characters.
            /// </summary>
            private string HandleOperandInt(uint bitNr)
            {
                uint fullNr = (uint)(bitNr / Bits);
                uint bitIndex = bitNr % Bits;
                return (fullNr * Rounds + bitIndex + offs).ToString().PadLeft(8, ' ');
            }

            /// <summary>
            /// Two uppercase hex digits per byte, with no separator: {0x0A, 0xFF} gives "0AFF". A
            /// null array gives an empty string.
            /// </summary>
            private string ConvertByteArrayToHexString(Byte[] bytes)
            {
                string hexstring = "";
                if (bytes != null)
                {
                    for (int i = 0; i < bytes.Length; i++)
                    {
                        hexstring += bytes[i].ToString("X2");
                    }
                }
                return hexstring;
            }

            public bool IsValid()
            {
                bool parseRule = false, parseType = false;
                // NR needs Rounds >= Bits. Count types 1, 2 and 0 pass with 10 ≥ 8, 100 ≥ 16 and 1
                // ≥ 1 after InitNumeric, while a failed offset parse gives 0 < 8 and fails. ST
                // needs a decoded operand letter.
                if (RType[0] == 'N' && RType[1] == 'R')
                    parseRule = Rounds >= Bits;
                else if (RType[0] == 'S' && RType[1] == 'T')
                    parseRule = (op != 'X');
                if (!parseRule)
                {
                    staticGp.Log("Error in " + moduleName + " in Reporting.Variable.IsValid(): invalid rounds, bits or operand of " + base.Group.GroupName + "." + base.ItemName, 17);
                }

                // Type B accepts any byte count.
                if (Type[0] == 'B')
                    parseType = true;
                else if (Type[0] == 'G')
                {
                    // For G only byte counts 1, 2 and 4 pass. Bits keeps the count type's group size
                    // that HandleOperandInt numbers by.
                    parseType = (Bytecount == 1 || Bytecount == 2 || Bytecount == 4);
                }
                else if (Type[0] == 'D')
                {
                    // When called from AskForGpVariables, PreviousValue has not been set yet, so D
                    // passes here. A set value must be one byte longer than Bytecount.
                    if (this.PreviousValue == null) parseType = true;
                    else parseType = (((Byte[])this.PreviousValue).Length == (Bytecount + 1));
                }

                if (!parseType)
                {
                    staticGp.Log("Error in " + moduleName + " in Reporting.Variable.IsValid(): invalid bits or bytecount of " + base.Group.GroupName + "." + base.ItemName, 17);
                }

                return (parseRule && parseType);
            }
            
        }

        /// <summary>
        /// Holds the row's fields as text, with numbers parsed later in AskForGpVariables. plcNo
        /// comes from AL_GROUP and operand from OFFSET.
        /// </summary>
        private struct ConfigRow
        {
            public string group;
            public string name;
            public string type;
            public string bytecount;
            public string rType;
            public string plcNo;
            public string operand;
            public string bits;
            public string rounds;
            public string mask;
            public string inverse;

            public ConfigRow(string group, string name, string type, string bytecount, string rType, string plcNo, string operand, string bits, string rounds, string mask, string inverse)
            {
                this.group = group;
                this.name = name;
                this.type = type;
                this.bytecount = bytecount;
                this.rType = rType;
                this.plcNo = plcNo;
                this.operand = operand;
                this.bits = bits;
                this.rounds = rounds;
                this.mask = mask;
                this.inverse = inverse;
            }
        }

        /// <summary>
        /// Returns false when either array is null or the lengths differ, even if both are null.
        /// Otherwise it stops at the first byte that differs.
        /// </summary>
        private static bool IsByteArraysEqual(Byte[] a, Byte[] b)
        {
            if (a == null || b == null || a.Length != b.Length)
                return false;
            bool result = true;
            for (int i = 0; i < a.Length; i++)
            {
                if (a[i] != b[i])
                {
                    result = false;
                    break;
                }
            }
            return result;
        }

        /// <summary>
        /// Only byte arrays are accepted. The cast throws for any other object, and a null argument
        /// fails at Clone.
        /// </summary>
        private static Object CloneObject(Object obj)
        {
            Byte[] toClone = (Byte[])obj;
            Byte[] ret = (Byte[])toClone.Clone();
            return ret;
        }

        /// <summary>
        /// Called on the GP thread by Variable and by AskForGpVariables. The long log form is used
        /// only when group, name and both values are all given, as they are for bit records. The
        /// "F" records use the short form.
        /// </summary>
        public static void AppendRecord(uint number, string operand, string action, string group, string name, string previousValue, string value)
        {
            if (group != null && name != null && previousValue != null && value != null)
                staticGp.Log(group + "." + name + " (" + previousValue + " -> " + value + "): " + number.ToString() + "." + operand + "." + action, 1);
            else
                staticGp.Log(number.ToString() + " " + operand + " " + action, 1);

            try
            {
                lock (messageQueue)
                {
                    // The time is taken at queue time, not at database write time. The source is
                    // the running application's product name.
                    messageQueue.Enqueue(new Message(DateTime.Now, Application.ProductName, number, operand, action));
                }
            }
            catch (Exception ex)
            {
                staticGp.Log("Error buffering message in " + moduleName + " in Reporting.AppendRecord(): " + ex.Message, 17);
            }
        }

        /// <summary>
        /// Message-thread loop. Each pass runs under the queue lock: it updates the count label,
        /// writes the buffer every serializationPeriod-th pass, and sends messages oldest first
        /// until the queue empties or a database call fails. It then sleeps messageThreadTimeout
        /// milliseconds. AppendRecord calls on the GP thread wait while the lock is held, including
        /// during database calls.
        /// </summary>
        public void ProcessMessageQueue()
        {
            Message message;
            string messageInfo = "";
            while (this.isMessageThreadRunning)
            {
                if (messageQueue == null)
                    continue;
                lock (messageQueue)
                {
                    mainForm.labelMessageCount.Text = messageQueue.Count.ToString();
                    // With the defaults of 20 and 100 ms, the buffer is rewritten roughly every 2
                    // seconds plus processing time, and only while messages are pending.
                    if (++messageThreadIterations % serializationPeriod == 0 && messageQueue.Count > 0)
                        WriteMessageBuffer();
                    while (messageQueue.Count > 0)
                    {
                        // Peek rather than Dequeue, so a message leaves the queue only after its
                        // stored procedure call succeeds.
                        message = messageQueue.Peek();
                        messageInfo = message.time + " " + message.algrp + " " + message.operand + " " + message.action;
                        SetArgumentsForSqlCommand(sqlCommand, message.time, message.source, message.algrp, message.operand, message.action);
                        try
                        {
                            DateTime start = DateTime.Now;
                            sqlCommand.ExecuteScalar();
                            // A slow call is only logged, and the message still counts as sent.
                            if ((DateTime.Now - start).TotalSeconds > 1)
                            {
                                gp.Log("Message logging exceeded 1 second.", 17); 
                            }
                        }
                        catch (Exception ex)
                        {
                            gp.Log("Error logging message " + messageInfo + " in " + moduleName + " in Reporting.ProcessMessageQueue(): " + ex, 17);
                            // Try to reconnect
                            try
                            {
                                // The connection is closed and reopened here. The message stays queued whatever
                                // the result, so a failed reconnect costs one more cycle and loses
                                // nothing.
                                if (dbConnection.State != ConnectionState.Closed)
                                    dbConnection.Close();
                                dbConnection.Open();
                            }
                            catch (Exception ex2)
                            {
                                gp.Log("Error logging message " + messageInfo + " in " + moduleName + " in Reporting.ProcessMessageQueue(). Reconnect failed: " + ex2, 17);                                
                            }
                            // Leaves the failed message at the head, so the next pass retries it
                            // after the sleep.
                            break;
                        }

                        messageQueue.Dequeue();
                        mainForm.labelLastMessage.Text = messageInfo;
                    }
                    // Deleting the file once everything is sent keeps ReadMessageBuffer from
                    // replaying logged messages at the next start.
                    if (messageQueue.Count == 0 && File.Exists(bufferFilePath))
                    { // Delete buffer when all messages have been logged
                        try
                        {
                            File.Delete(bufferFilePath);
                        }
                        catch (Exception ex)
                        {
                            gp.Log("Error deleting message buffer (" + bufferFilePath + ") in " + moduleName + " in Reporting.WriteMessageBuffer(): " + ex.Message, 17);
                        }
                    }
                }
                // The sleep happens outside the lock, so AppendRecord can enqueue in the meantime.
                Thread.Sleep(this.messageThreadTimeout);
            }

            // Anything still pending at shutdown is saved, so the next constructor restores it
            // through ReadMessageBuffer.
            if (messageQueue != null && messageQueue.Count > 0) WriteMessageBuffer();
        }

        /// <summary>
        /// The time is parsed back from the string that the Message constructor made with
        /// DateTime.ToString. Only the first character of action is passed.
        /// </summary>
        private void SetArgumentsForSqlCommand(OleDbCommand sqlCommand, string time, string source, uint algrp, string operand, string action)
        {
            sqlCommand.Parameters["time"].Value = DateTime.Parse(time);
            sqlCommand.Parameters["source"].Value = source;
            sqlCommand.Parameters["algrp"].Value = algrp;
            sqlCommand.Parameters["operand"].Value = operand;
            sqlCommand.Parameters["action"].Value = action[0];
        }

        /// <summary>
        /// Overwrites the buffer file with the whole current queue. Errors are logged and not
        /// thrown, so the messages stay in memory and are written again at the next period.
        /// </summary>
        private void WriteMessageBuffer()
        {
            XmlSerializer mySerializer = new XmlSerializer(typeof(MessageQueue));
            try
            {
                // Creating the writer can fail, for example on a missing folder. The outer catch
                // logs that case.
                TextWriter myWriter = new StreamWriter(bufferFilePath);
                try
                {
                    mySerializer.Serialize(myWriter, messageQueue);
                }
                catch (Exception ex)
                {
                    gp.Log("Error writing message buffer (" + bufferFilePath + ") in " + moduleName + " in Reporting.WriteMessageBuffer(): " + ex.Message, 17);
                }
                finally
                {
                    myWriter.Close();
                }
            }
            catch (Exception ex)
            {
                gp.Log("Error writing message buffer (" + bufferFilePath + ") in " + moduleName + " in Reporting.WriteMessageBuffer(): " + ex.Message, 17);
            }
        }

        /// <summary>
        /// A first-in, first-out list over an ArrayList. It implements ICollection so XmlSerializer
        /// can write it through the indexer and rebuild it through Add. SyncRoot is the queue
        /// itself, which matches the lock(messageQueue) calls.
        /// </summary>
        public class MessageQueue : ICollection
        {
            public Message this[int index]
            {
                get { return (Message)messageList[index]; }
            }

            public void CopyTo(Array a, int index)
            {
                messageList.CopyTo(a, index);
            }

            public int Count
            {
                get { return(messageList.Count); }
            }

            public object SyncRoot
            {
                get { return this; }
            }

            public bool IsSynchronized
            {
                // The queue does not lock itself, so callers have to lock it.
                get { return false; }
            }

            public System.Collections.IEnumerator GetEnumerator()
            {
                return messageList.GetEnumerator();
            }

            public void Add(Message message)
            {
                messageList.Add(message);
            }

            /// <summary>
            /// Appends at the tail. Peek and Dequeue read from index 0.
            /// </summary>
            public void Enqueue(Message message)
            {
                Add(message);
            }

            /// <summary>
            /// Throws when the queue is empty. ProcessMessageQueue checks Count first.
            /// </summary>
            public Message Peek()
            {
                if (messageList.Count > 0)
                    return (Message)messageList[0];
                else
                    throw new InvalidOperationException("The queue is empty.");
            }

            /// <summary>
            /// RemoveAt(0) shifts every remaining entry down by one.
            /// </summary>
            public Message Dequeue()
            {
                if (messageList.Count > 0)
                {
                    Message message = (Message)messageList[0];
                    messageList.RemoveAt(0);
                    return message;
                }
                else
                    throw new InvalidOperationException("The queue is empty.");
            }

            private ArrayList messageList = new ArrayList();
        }

        /// <summary>
        /// One queued database record. Public fields and the parameterless constructor let
        /// XmlSerializer write it to the buffer file and read it back.
        /// </summary>
        public class Message
        {
            public string time;
            public string source;
            public uint algrp;
            public string operand;
            public string action;

            /// <summary>
            /// Needed by XmlSerializer when reading the buffer file.
            /// </summary>
            public Message()
            {
            }

            public Message(DateTime time, string source, uint algrp, string operand, string action)
            {
                // Stored as text in the current culture's format, which SetArgumentsForSqlCommand
                // parses back with DateTime.Parse.
                this.time = time.ToString();
                this.source = source;
                this.algrp = algrp;
                this.operand = operand;
                this.action = action;
            }
        }
    }
}
