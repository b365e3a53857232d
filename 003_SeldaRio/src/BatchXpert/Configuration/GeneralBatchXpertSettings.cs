/*
 * Keeps the application-wide settings held in an XML config file under
 * configuration/applicationSettings/BatchXpert, reached through a lazily created shared instance
 * that loads the file on first access. Load reads each key into a property, then resolves the
 * project file name and loads that project; from then on the project's language values override
 * the ones held locally. Setters raise property-change notifications through the base class. Save
 * writes the properties back into the same node and creates the document if the file is missing.
 * The master station number can also be resolved from the BatchConfig database when it is set to
 * 9.
 */
using SeldaRio.BatchXpert.Environment;
using SeldaRio.Logging;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Xml;

namespace SeldaRio.BatchXpert.Configuration
{
    public class GeneralBatchXpertSettings : XmlSettingsBase
    {
        private static Logger Log = new Logger("GeneralBatchXpertSettings");

        #region Singleton

        /// <summary>
        /// Null until a project file name passes the checks in TryLoadProjectFile and the file
        /// loads. The four language properties read through it whenever it is set.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private BatchXpertProjectFile _ProjectFile;
        public BatchXpertProjectFile ProjectFile
        {
            get { return _ProjectFile; }
            set { _ProjectFile = value; }
        }

        private static GeneralBatchXpertSettings _Instance;
        public static GeneralBatchXpertSettings Instance
        {
            get
            {
                // Created only on first access. A failing Load is logged and swallowed, so callers
                // get an instance holding the constructor defaults plus whatever values Load had
                // assigned before the exception.
                if (_Instance == null)
                {
                    _Instance = new GeneralBatchXpertSettings();
                    try
                    {
                        _Instance.Load();
                    }
                    catch (Exception ex)
                    {
                        Log.Error("Failed to load Singleton Config File");
                    }
                }
                return _Instance;
            }
        }
        #endregion

        #region Properties
        private string _BdeConnection;
        public string BdeConnection
        {
            get { return _BdeConnection; }
            set
            {
                // Notification fires only on a real change, so Load reassigning the same string
                // raises nothing.
                if (_BdeConnection != value)
                {
                    _BdeConnection = value;
                    OnNotifyPropertyChanged("BdeConnection");
                }
            }
        }

        private string _BatchConfigConnection;
        public string BatchConfigConnection
        {
            get { return _BatchConfigConnection; }
            set
            {
                if (_BatchConfigConnection != value)
                {
                    _BatchConfigConnection = value;
                    OnNotifyPropertyChanged("BatchConfigConnection");
                }
            }
        }

        private string _MaterialConnection;
        public string MaterialConnection
        {
            get { return _MaterialConnection; }
            set
            {
                if (_MaterialConnection != value)
                {
                    _MaterialConnection = value;
                    OnNotifyPropertyChanged("MaterialConnection");
                }
            }
        }

        private string _UserConfigConnection;
        public string UserConfigConnection
        {
            get { return _UserConfigConnection; }
            set
            {
                if (_UserConfigConnection != value)
                {
                    _UserConfigConnection = value;
                    OnNotifyPropertyChanged("UserConfigConnection");
                }
            }
        }

        private string _StartupLanguage;
        public string StartupLanguage
        {
            get
            {
                // With a project loaded, its value wins over the local field. Values held locally
                // before the project was loaded are not copied into it, so they are hidden from
                // then on.
                if(ProjectFile != null)
                {
                    return ProjectFile.StartupLanguage;
                }
                else
                {
                    return _StartupLanguage;
                }
            }
            set
            {
                // The local field is written even while a project is loaded. It still holds the
                // value if the project is later dropped, for example when ProjectFileName changes
                // to a path with no file.
                _StartupLanguage = value;
                if (ProjectFile != null) { ProjectFile.StartupLanguage = value; }
                OnNotifyPropertyChanged("StartupLanguage");
            }
        }

        private string _SystemLanguage0;
        public string SystemLanguage0
        {
            get
            {
                if(ProjectFile != null)
                {
                    return ProjectFile.SystemLanguage0;
                }
                else
                {
                    return _SystemLanguage0;
                }
            }
            set
            {
                _SystemLanguage0 = value;
                if (ProjectFile != null) { ProjectFile.SystemLanguage0 = value; }
                OnNotifyPropertyChanged("SystemLanguage0");
            }
        }

        private string _SystemLanguage1;
        public string SystemLanguage1
        {
            get
            {
                if (ProjectFile != null)
                {
                    return ProjectFile.SystemLanguage1;
                }
                else
                {
                    return _SystemLanguage1;
                }
            }
            set
            {
                _SystemLanguage1 = value;
                if (ProjectFile != null) { ProjectFile.SystemLanguage1 = value; }
                OnNotifyPropertyChanged("SystemLanguage1");
            }
        }

        private string _SystemLanguage2;
        public string SystemLanguage2
        {
            get
            {
                if (ProjectFile != null)
                {
                    return ProjectFile.SystemLanguage2;
                }
                else
                {
                    return _SystemLanguage2;
                }
            }
            set
            {
                _SystemLanguage2 = value;
                if (ProjectFile != null) { ProjectFile.SystemLanguage2 = value; }
                OnNotifyPropertyChanged("SystemLanguage2");
            }
        }

        private int _MasterStationNumber;
        public int MasterStationNumber
        {
            get { return _MasterStationNumber; }
            set
            {
                // There is no change check here, so every assignment raises the notification,
                // including the one Load makes.
                _MasterStationNumber = value;
                OnNotifyPropertyChanged("MasterStationNumber");
            }
        }

        private string _ProjectFileName;
        public string ProjectFileName
        {
            get { return _ProjectFileName; }
            set
            {
                // Changing the name reloads the project at once. Assigning the same name does
                // nothing, which is why Load calls TryLoadProjectFile again itself.
                if (_ProjectFileName != value)
                {
                    _ProjectFileName = value;
                    TryLoadProjectFile(ProjectFileName);
                    OnNotifyPropertyChanged("ProjectFileName");
                }
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private global::System.Exception _ProjectFileLoadError;
        public global::System.Exception ProjectFileLoadError
        {
            get { return _ProjectFileLoadError; }
        }

        /// <summary>
        /// True only when the last TryLoadProjectFile call ended in an exception. A missing file or
        /// a skipped name clears the error instead.
        /// </summary>
        public bool ProjectFileLoadingFailed
        {
            get { return ProjectFileLoadError != null; }
        }

        private bool _StartupCheckDatabases;
        public bool StartupCheckDatabases
        {
            get { return _StartupCheckDatabases; }
            set
            {
                _StartupCheckDatabases = value;
                OnNotifyPropertyChanged("StartupCheckDatabases");
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private SeldaRio.Logging.LogManager.LoggingLevel _LogLevel;
        /// <summary>
        /// LogLevel and LogFilePath use plain setters, so their changes raise no notification.
        /// </summary>
        public SeldaRio.Logging.LogManager.LoggingLevel LogLevel
        {
            get { return _LogLevel; }
            set { _LogLevel = value; }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _LogFilePath;
        public string LogFilePath
        {
          get { return _LogFilePath; }
          set { _LogFilePath = value; }
        }
        #endregion

        /// <summary>
        /// These defaults are what Load passes along as the current values for each key, and what
        /// Save writes if Load never ran. Fields are assigned directly, so the constructor raises
        /// no notifications.
        /// </summary>
        public GeneralBatchXpertSettings() : base(new global::System.IO.FileInfo(BxInstallation.GetBatchXpertPath() + "BatchXpert.config"))
        {
            ProjectFile = null;

            _BdeConnection = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BDE;Data Source=.\GALDATIA";
            _BatchConfigConnection = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\GALDATIA";
            _MaterialConnection = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=Material;Data Source=.\GALDATIA";
            _UserConfigConnection = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=Material;Data Source=.\GALDATIA";

            _StartupLanguage = "en";
            _SystemLanguage0 = "en";
            _SystemLanguage1 = "de";
            _SystemLanguage2 = "es";

            _MasterStationNumber = 0;
            _ProjectFileName = "";

            _StartupCheckDatabases = false;

            // The log level starts from the logging system's current threshold, and the log path
            // starts from the installation.
            LogLevel = SeldaRio.Logging.LogManager.LoggingThreshold;
            LogFilePath = BxInstallation.GetLogfilePath();
        }

        public void Load()
        {
            // A missing file leaves every default in place and skips project loading, so
            // ProjectFile stays null.
            if (!FileName.Exists)
            {
                return;
            }

            global::System.IO.StreamReader reader = FileName.OpenText();
            string xml = reader.ReadToEnd();
            reader.Close();

            XmlDocument document = new XmlDocument();
            // The null resolver stops the parser from fetching external DTDs or entities.
            document.XmlResolver = null;
            document.LoadXml(xml);

            // Walks down to the BatchXpert node under configuration/applicationSettings; every key
            // below is read from that one node.
            XmlNode config = GetOrCreateNode(document, "configuration");
            XmlNode app = GetOrCreateNode(config, "applicationSettings");
            XmlNode node = GetOrCreateNode(app, "BatchXpert");

            // Each key is read with the property's current value as the third argument, so a fresh
            // instance offers the constructor defaults. Some key names differ from the property
            // names (BDEConnectionString, Loglevel), and they must match the names Save writes.
            BatchConfigConnection = GetOrCreateSetting(node, "BatchConfigConnectionString", BatchConfigConnection);
            BdeConnection = GetOrCreateSetting(node, "BDEConnectionString", BdeConnection);
            MaterialConnection = GetOrCreateSetting(node, "MaterialConnectionString", MaterialConnection);
            UserConfigConnection = GetOrCreateSetting(node, "UserConfigConnection", UserConfigConnection);
            // If a project from an earlier Load is still set, these four setters write into it as
            // well as into the local fields, because TryLoadProjectFile only runs further down.
            StartupLanguage = GetOrCreateSetting(node, "StartupLanguage", StartupLanguage);
            SystemLanguage0 = GetOrCreateSetting(node, "SystemLanguage0", SystemLanguage0);
            SystemLanguage1 = GetOrCreateSetting(node, "SystemLanguage1", SystemLanguage1);
            SystemLanguage2 = GetOrCreateSetting(node, "SystemLanguage2", SystemLanguage2);
            // Text is converted with the VB runtime. A non-numeric MasterStationNumber or
            // Loglevel, or a StartupCheckDatabases value that is not a boolean, throws
            // InvalidCastException out of Load.
            MasterStationNumber = Conversions.ToInteger(GetOrCreateSetting(node, "MasterStationNumber", Conversions.ToString(MasterStationNumber)));
            StartupCheckDatabases = Conversions.ToBoolean(GetOrCreateSetting(node, "StartupCheckDatabases", Conversions.ToString(StartupCheckDatabases)));
            // The log level is stored as its integer value and cast back without a range check, so
            // an int with no matching enum member is kept as it is.
            LogLevel = (SeldaRio.Logging.LogManager.LoggingLevel)Conversions.ToInteger(GetOrCreateSetting(node, "Loglevel", Conversions.ToString((int)LogLevel)));
            LogFilePath = GetOrCreateSetting(node, "LogFilePath", LogFilePath);

            // VisuProjectFile is read first and its value passed as the fallback for
            // BatchXpertProjectFile. For example, a file holding only VisuProjectFile=X yields
            // ProjectFileName X.
            string tmpVisuProjName = GetOrCreateSetting(node, "VisuProjectFile", ProjectFileName);
            ProjectFileName = GetOrCreateSetting(node, "BatchXpertProjectFile", tmpVisuProjName);
            // This explicit call is needed because the setter above skips loading when the name is
            // unchanged, for example an empty name in the file matching the empty default. When
            // the name did change, the project is loaded twice.
            TryLoadProjectFile(ProjectFileName);
        }

        public void Save()
        {
            Log.Debug("Saving Settings");
            XmlDocument document;
            // An existing file is loaded and updated in place, keeping any other nodes it holds;
            // otherwise the base class supplies a new document.
            if (FileName.Exists)
            {
                document = new XmlDocument();
                document.XmlResolver = null;
                global::System.IO.StreamReader reader = FileName.OpenText();
                string xml = reader.ReadToEnd();
                reader.Close();

                document.LoadXml(xml);
            }
            else
            {
                document = CreateEmptyXML();
            }

            XmlNode config = GetOrCreateNode(document, "configuration");
            XmlNode app = GetOrCreateNode(config, "applicationSettings");
            XmlNode node = GetOrCreateNode(app, "BatchXpert");

            // Key names here mirror those in Load. VisuProjectFile is not written, so after a save
            // the project name is found only under BatchXpertProjectFile.
            SetOrCreateSetting(node, "BatchConfigConnectionString", BatchConfigConnection);
            SetOrCreateSetting(node, "BDEConnectionString", BdeConnection);
            SetOrCreateSetting(node, "MaterialConnectionString", MaterialConnection);
            SetOrCreateSetting(node, "UserConfigConnection", UserConfigConnection);
            // The language getters are used, so while a project is loaded its values, not the
            // local fields, are written.
            SetOrCreateSetting(node, "StartupLanguage", StartupLanguage);
            SetOrCreateSetting(node, "SystemLanguage0", SystemLanguage0);
            SetOrCreateSetting(node, "SystemLanguage1", SystemLanguage1);
            SetOrCreateSetting(node, "SystemLanguage2", SystemLanguage2);
            // Conversions.ToString renders the bool as True or False, which ToBoolean in Load
            // reads back.
            SetOrCreateSetting(node, "MasterStationNumber", Conversions.ToString(MasterStationNumber));
            SetOrCreateSetting(node, "StartupCheckDatabases", Conversions.ToString(StartupCheckDatabases));
            SetOrCreateSetting(node, "Loglevel", Conversions.ToString((int)LogLevel));
            SetOrCreateSetting(node, "LogFilePath", LogFilePath);
            SetOrCreateSetting(node, "BatchXpertProjectFile", ProjectFileName);

            document.Save(FileName.FullName);
        }

        private void TryLoadProjectFile(string projFilename)
        {
            try
            {
                _ProjectFile = null;
                // The extension test uses the ProjectFileName property, not the argument, and
                // lowercases it. Names like PLANT.GPP and plant.gpp are therefore both skipped
                // with ProjectFile null and no error recorded.
                if (!(string.IsNullOrEmpty(projFilename)) & !(ProjectFileName.ToLower().EndsWith(".gpp")))
                {
                    global::System.IO.FileInfo file = new System.IO.FileInfo(projFilename);
                    // A name that points to no file leaves ProjectFile null; because the error is
                    // cleared below, ProjectFileLoadingFailed also reads false.
                    if(file.Exists)
                    {
                        _ProjectFile = BatchXpertProjectFile.LoadNew(projFilename);
                    }
                    else
                    {
                        _ProjectFile = null;
                    }
                }

                // Reached after a load, a skipped name or a missing file, so each of these clears
                // an earlier error.
                _ProjectFileLoadError = null;
            }
            catch (global::System.Exception ex)
            {
                // Any exception from the FileInfo construction or LoadNew is kept for
                // ProjectFileLoadError instead of being rethrown, and the project is dropped.
                Log.Error("Failed to load Project file '{0}' due to error: {1}", FileName, ex.Message);

                _ProjectFile = null;
                _ProjectFileLoadError = ex;
            }
        }

        /// <summary>
        /// Maps the configured number. Values 0 to 8 are returned as they are and 9 asks the
        /// database. Anything else, for example -1 or 12, falls back to 0 with a warning.
        /// </summary>
        public int TranslateAndValidateMasterStaionNumber()
        {
            const int SLAVESTATION = 0;

            int tmp = MasterStationNumber;

            bool inDefinedRange = (tmp >= 0) && (tmp <= 8);
            if (inDefinedRange)
            {
                return MasterStationNumber;
            }
            else if (tmp == 9)
            {
                Log.Debug("Master Station Number is configured to be determined automatically");
                return LoadMasterStationNumberFromDatabase();
            }
            else
            {
                Log.Warning("Configured Master Station Number is outside of the valid range of 0-8. The Configured number was {0}", MasterStationNumber);
                return SLAVESTATION;
            }
        }

        /// <summary>
        /// Every failure, from an unreachable server to an unknown host name, ends in 0 rather than
        /// an exception.
        /// </summary>
        private int LoadMasterStationNumberFromDatabase()
        {
            int SLAVESTATION = 0;

            try
            {
                string HostName = global::System.Environment.MachineName;
                Log.Debug("Query BatchConfig Database for configuration of local station name {0}", HostName);

                // The collation makes the host-name comparison case-insensitive, so a station name
                // stored in different case still finds its row.
                string cmd = @"SELECT [STATION_MASTER_NO] FROM [BC_STATIONS] WHERE [STATION_NAME] = @HostName
                                            COLLATE SQL_Latin1_General_CP1_CI_AS";

                // The using blocks dispose the connection and command on every path, including the
                // early return from inside.
                using (System.Data.SqlClient.SqlConnection conn = new System.Data.SqlClient.SqlConnection(BatchConfigConnection))
                using (System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand(cmd, conn))
                {
                    // The machine name is passed as a parameter rather than spliced into the SQL
                    // text.
                    command.Parameters.Add("@HostName", System.Data.SqlDbType.NVarChar).Value = HostName;

                    conn.Open();
                    // ExecuteScalar gives the first column of the first row, or null when there
                    // are no rows. Only a boxed int passes the check, so null, DBNull or a column
                    // of another numeric type all end in 0.
                    object retVal = command.ExecuteScalar();
                    if (retVal is int)
                    {
                        Log.Debug("Database was configured for Station number {0}", retVal);
                        return Conversions.ToInteger(retVal);
                    }

                    Log.Warning("The host name '{0}' was not defined in the database. Starting up as Slave station", HostName);
                    return SLAVESTATION;
                }
            }
            catch (global::System.Exception ex)
            {
                Log.Error("Failed to query Master Station number from server. Assuming it is an 'Slave'");
                Log.Error(ex);
                return SLAVESTATION;
            }
        }
    }
}
