using System;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using System.Security;
using System.Diagnostics;
using System.Configuration;
using SeldaRio.Logging;
using SeldaRio.XML;
using System.Xml;
using System.Xml.Serialization;
using System.ComponentModel;

namespace SeldaRio.BatchXpert.Configuration
{
    /// <summary>
    /// Project settings stored as XML by XMLDocumentSerializer under the root name in XMLRoot;
    /// LoadNew upgrades older file versions in memory before deserializing.
    /// </summary>
    public class BatchXpertProjectFile:System.ComponentModel.INotifyPropertyChanged
    {        
        static Logger log = new Logger("BatchXpert Project File");
        /// <summary>
        /// Used both as the serializer root and inside the FileVersion XPath in CheckUpgrade, so
        /// renaming it makes existing project files unreadable.
        /// </summary>
        private static string XMLRoot ="BatchXpertProject";

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// the Structures Version of this File
        /// </summary>
        static readonly Version Version = new Version(1, 1, 1, 0);

        
        /// <summary>
        /// Defaults for a new project; loading replaces them with the values read from the file.
        /// </summary>
        public BatchXpertProjectFile()
        {
            FileVersion = Version.ToString();
            LastBatchXpertVersion = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertVersion();
            this.ProjectPaths = new BatchXpertProjectFile.PathSettings();
            _StartupLanguage = "en";
            _SystemLanguage0 = "en";
            _SystemLanguage1 = "de";
            _SystemLanguage2 = "es";
            _LastStartedSQLServerVersion = "0.0.0.0";
            _DatabaseType = DatabaseStartupOption.AttachedDataBase;
            // Null means "not resolved yet"; GetVisuProjectFile fills and caches it.
            this._VisuProjectFile = null;
            SynchronizeNodes = false;
        }

        private string _StartupLanguage;
        private string _SystemLanguage0;
        private string _SystemLanguage1;
        private string _SystemLanguage2;
        private string _LastStartedSQLServerVersion;
        private DatabaseStartupOption _DatabaseType;
        private FileInfo _VisuProjectFile;
        private bool _SynchronizeNodes;

        /// <summary>
        /// this File Version
        /// </summary>
        public string FileVersion { get; set; }

        /// <summary>
        /// The Filename of the File
        /// </summary>
        [Browsable(false)]
        public string FileName { get; set; }
        /// <summary>
        /// The Expected File Extenstion
        /// </summary>
        public static string FileExtenstion
        {
            get
            {
                return ".bxproj";
            }
        }
        /// <summary>
        /// Gets or sets the BatchXpert version this file was last used with
        /// </summary>
        public string LastBatchXpertVersion { get; set; }
        /// <summary>
        /// Gets or sets the version number of the database.
        /// </summary>
        public string DataBaseVersion { get; set; }
        /// <summary>
        /// Gets or sets the Version number of the data base that was created on this file.
        /// </summary>
        public string DataBaseFileVersion { get; set; }
        /// <summary>
        /// Gets or sets the Location for the Data Files of this Batchxpert Project
        /// </summary>
        [TypeConverter(typeof(ExpandableObjectConverter))]
        public PathSettings ProjectPaths { get; set; }
         /// <summary>
         /// Project-relative paths. For VisuFile, Path.Combine with the project folder gives "C:\P"
         /// + "Visu\Visu.gpp" = "C:\P\Visu\Visu.gpp", and an absolute value is used as it stands.
         /// </summary>
         public class PathSettings
        {
            public PathSettings()
            {
                DataFilePath = "Data";
                ConfigurationFilePath = "Config";
                ReportFilePath = "Reports";
                TempPath = "Temp";
                VisuFile = @"Visu\Visu.gpp";
                BackupPath = "Backup";
            }
            /// <summary>
            /// The Location for the Data Files of this Batchxpert Project
            /// </summary>
            public string DataFilePath { get; set; }
            /// <summary>
            /// The Location for the Configruation File (Record Formats for Database)
            /// </summary>
            public string ConfigurationFilePath { get; set; }
            /// <summary>
            /// The Location for the Report files
            /// </summary>
            public string ReportFilePath { get; set; }
            /// <summary>
            /// The Location for temporary Datafiles.
            /// </summary>         
            public string TempPath { get; set; }
            /// <summary>
            /// The path to the Visu File.
            /// </summary>
            public string VisuFile { get; set; }
            /// <summary>
            /// the path for database Backups
            /// </summary>
            public string BackupPath { get; set; }

        }

        /// <summary>
        /// Returns the Project Folder for this Project
        /// </summary>
        public System.IO.DirectoryInfo ProjectPath
        {
            get
            {
                // Null without a FileName; GetVisuProjectFile dereferences this, so it needs
                // FileName set.
                if (string.IsNullOrEmpty(this.FileName)){return null;}
                else
                {
                    try
                    {
                        // The FileInfo constructor throws on malformed paths; that is logged and
                        // reported as null.
                        return new System.IO.FileInfo(this.FileName).Directory;
                    }
                    catch (Exception ex)
                    {                        
                        log.Error("Unable to determine Project Path. the filename was '{0}' and the error was: {1}",this.FileName,ex.Message);
                        return null;
                    }
                }
            }
        }
        /// <summary>
        /// Gets or sets the language that was chosen on startup during the last session.
        /// </summary>
        public string StartupLanguage
        {
            get   
            {
                return _StartupLanguage;
            }
            set
            {
                _StartupLanguage = value;
            }
        }
        /// <summary>
        /// Gets or sets the first system language of this Project
        /// </summary>
        public string SystemLanguage0
        {
            get   
            {
                return _SystemLanguage0;
            }
            set
            {
                _SystemLanguage0 = value;
            }
        }
        /// <summary>
        /// Gets or sets the second system language of this Project
        /// </summary>
        public string SystemLanguage1
        {
            get   
            {
                return _SystemLanguage1;
            }
            set
            {
                _SystemLanguage1 = value;
            }
        }
        /// <summary>
        /// Gets or sets the third system language of this Project
        /// </summary>
        public string SystemLanguage2
        {
            get   
            {
                return _SystemLanguage2;
            }
            set
            {
                _SystemLanguage2 = value;
            }
        }

        /// <summary>
        /// Gets the version of the last sql Server instance
        /// that this project file started the database into.
        /// </summary>
        public string LastStartedSQLServerVersion
        {
            get   
            {
                return _LastStartedSQLServerVersion;
            }
            set 
            {
                if (_LastStartedSQLServerVersion != value)
                {
                    _LastStartedSQLServerVersion = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Database Type that will be started
        /// </summary>
        public DatabaseStartupOption DatabaseType
        {
            get   
            {
                return _DatabaseType;
            }
            set  
            {
                _DatabaseType = value;
            }
        }
        /// <summary>
        /// Returns the Visu.gpp File used by this project
        /// </summary>
        /// <returns>the Visu project file or null if none was found</returns>
        public FileInfo GetVisuProjectFile()
        {
            // A found file is cached for the object's lifetime, so later changes to VisuFile or
            // FileName are not picked up. A null search result is not cached, so each call
            // searches again.
            if (_VisuProjectFile == null)
            {
                FileInfo visu = new FileInfo(System.IO.Path.Combine(ProjectPath.FullName, ProjectPaths.VisuFile));
                // An empty VisuFile is accepted as is: the FileInfo then points at the project
                // folder path itself, whose Exists is false.
                if (visu.Exists || ProjectPaths.VisuFile == "")
                {
                    _VisuProjectFile = visu;
                }
                else
                {
                    //if the defined Visu File does not exist, we have to search for a
                    //gpp File in its directory or in the project directory
                    System.IO.DirectoryInfo visuDir = new System.IO.DirectoryInfo(System.IO.Path.Combine(ProjectPath.FullName, "Visu"));
                    // Fallback search: the configured file's folder when it exists, otherwise the
                    // project folder.
                    if (!string.IsNullOrEmpty(this.ProjectPaths.VisuFile) & visu.Directory.Exists)
                    {
                        visuDir = visu.Directory;
                    }
                    else
                    {
                        visuDir = this.ProjectPath;
                    }
                    // Takes the first .gpp in the order GetFiles returns; null when there is none.
                    _VisuProjectFile = visuDir.GetFiles("*.gpp").FirstOrDefault();
                }

            }
            return _VisuProjectFile;
           

        }
        /// <summary>
        /// Returns the Visu Visu Project Directory
        /// </summary>
        /// <returns>the directory named like the Visu project file</returns>
        public DirectoryInfo GetVisuProjectDirectory()
        {
            // A folder beside the .gpp, named after it in lower case, for example
            // "C:\P\Visu\Visu.gpp" gives "C:\P\Visu\visu". Throws when no .gpp file is found.
            var dir = new System.IO.DirectoryInfo(System.IO.Path.Combine(this.GetVisuProjectFile().Directory.FullName, this.GetVisuProjectFile().Name.ToLower().Replace(".gpp","")));
            return dir;
        }

        /// <summary>
        /// Gets or sets a value that indicates that the Project might not be consistent 
        /// and all nodes need to be synchronized
        /// </summary>
        public bool SynchronizeNodes
        {
            get   
            {
                return _SynchronizeNodes;
            }
            set   
            {
                _SynchronizeNodes = value;
            }
        }

        /// <summary>
        /// Loads the File using the given Filename
        /// </summary>
        /// <param name="fileName"></param>
        public void Load(string fileName)
        {
            this.FileName = fileName;
            this.Load();
        }

        /// <summary>
        /// Loads the Data from the file
        /// </summary>
        public void Load()
        {
            // Reads into a fresh object and copies its properties onto this one, so existing
            // references to this instance see the loaded values.
            BatchXpertProjectFile NewFile = BatchXpertProjectFile.LoadNew(this.FileName);            
            SeldaRio.Tools.ObjectTools.CopyPropertiesTo(NewFile, this);
            this.FileName = this.FileName;
        }
        /// <summary>
        /// Loads a new Batchxpert Project file from the given File name
        /// </summary>
        /// <param name="fileName">the FIlename</param>
        /// <returns>a new project file read from the given file</returns>
        public static BatchXpertProjectFile LoadNew(string fileName)
        {
            // Missing or malformed XML throws from Load before the try block and never reaches
            // Repair. Upgrade and deserialization failures go to Repair, which always throws, so
            // callers either get a file or an exception.
            XMLDocumentSerializer serializer = new XMLDocumentSerializer();
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(fileName);
            BatchXpertProjectFile retDat = null;
            try
            {
                CheckUpgrade(xmlDoc, fileName);
                retDat = (BatchXpertProjectFile)serializer.Deserialize(xmlDoc, XMLRoot);
            }
            catch (Exception ex)
            {
                
                log.Error("Deserializing of file {0} failed: {1}",fileName,ex);
                retDat = Repair(xmlDoc,serializer, fileName,ex);
            }
            // The path is taken from where the file was read, not from the XML, so a moved file
            // reports its actual location.
            retDat.FileName = fileName;
            return retDat;
        }
        /// <summary>
        /// Saves this File to disk
        /// </summary>
        public void Save()
        {
            this.Save(this.FileName);
        }
        /// <summary>
        /// Saves the File to Disk at the given filename
        /// </summary>
        /// <param name="fileName">the file name of the file</param>
        public void Save(string fileName)
        {
            try
            {
                System.IO.FileInfo f = new FileInfo(fileName);
                // Creates a missing project folder before writing.
                if (!f.Directory.Exists)
                {
                    f.Directory.Create();
                }
                // Stamps the current structure version so the file matches the layout being
                // written and a later load skips the upgrade.
                this.FileVersion = BatchXpertProjectFile.Version.ToString();
                this.FileName = fileName;
                XMLDocumentSerializer serializer = new XMLDocumentSerializer();
                serializer.SerializeToXMLDocument(this, XMLRoot).Save(fileName);
                this.FileName = fileName;
                log.Info("Project file {0} saved to disk", fileName);                
            }
            catch (Exception ex)
            {
                log.Error("file {0} could not be saved to disk: {1}", fileName, ex);
                // Rethrown after logging; callers must handle save failures.
                throw;
            }
        }

        /// <summary>
        /// The ways the database of the project can be started
        /// </summary>
        public enum DatabaseStartupOption
        {
            GlobalDatabase,
            AttachedDataBase,
            DataBaseStarted,
            Microsoft_SQL_20xx
        }

        /// <summary>
        /// Checks and upgrades the file if its necessary
        /// </summary>
        /// <param name="Xmldoc">the xmldocument that is loaded</param>
        /// <param name="filename">the original filename</param>
        private static void CheckUpgrade(XmlDocument Xmldoc, string filename)
        {
            // Depends on the serializer's layout: a root Complex element with a Simple FileVersion
            // property. A missing node gives a NullReferenceException, and an unparsable version
            // gives an exception from the Version constructor.
            string xpath = string.Format("/Complex[@name='{0}']/Properties/Simple[@name='FileVersion']/@value", XMLRoot);
            string cString = Xmldoc.SelectSingleNode(xpath).Value;
            Version docVersion = new Version(cString);
            // Upgrades only the in-memory document, then raises its version so deserialization
            // sees the current layout; the file on disk changes only on Save. A newer file is only
            // logged as a warning and is still deserialized.
            if (Version > docVersion)
            {
                Upgrade(Xmldoc, docVersion, filename);
                Xmldoc.SelectSingleNode(xpath).Value = Version.ToString();
            }
            if (Version < docVersion)
            {
                log.Warning(string.Format("File version was newer than expected File version was {0}, expected version was {1}", docVersion, Version));
            }
        }

        /// <summary>
        /// Upgrade steps are keyed by the old file version, in ascending order. Assigning
        /// FileVersion here changes only the local parameter; CheckUpgrade rewrites the document
        /// version itself.
        /// </summary>
        private static void Upgrade(XmlDocument Xmldoc, Version FileVersion, string filename)
        {
            log.Info(string.Format("try to Upgrade file from file version {0} to {1}", FileVersion, Version));
            if (FileVersion < new Version("1.1.1.0"))
            {
                log.Debug(string.Format("Added new Fields for Last SQL Version that started the Project. the current file version is {0}", FileVersion));
                //no change here
                FileVersion = Version;
            }

            log.Info("File Upgraded");
        }

        /// <summary>
        /// Always ends by throwing err, the exception that led here.
        /// </summary>
        private static BatchXpertProjectFile Repair(XmlDocument Xmldoc,XMLDocumentSerializer serializer, string filename, Exception err)
        {
            try
            {
                log.Info("try to Repair file");
                throw new NotImplementedException("File restauration is not implemented yet, please fix the file manually");                
            }
            catch (Exception ex)
            {
                log.Error("Failed to Repair file with error: {0}", ex);
                throw err;
            }
        }
    }
}
