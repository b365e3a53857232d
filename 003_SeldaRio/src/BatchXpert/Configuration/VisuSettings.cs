/*
 * Reads and writes station, path, database and language settings in an INI file through an INI
 * provider, keeping them in plain properties whose defaults come from the constructor. Load
 * replaces the defaults with what the file holds and strips the provider part from each connection
 * string. Save writes every value back and adds that part again. Language values travel through
 * the file as integers and are cast to the language enum.
 */
using SeldaRio.BatchXpert.Environment;
using SeldaRio.FileSystem;
using SeldaRio.Logging;
using System;
using System.Diagnostics;
using System.IO;

namespace SeldaRio.BatchXpert.Configuration {
/// <summary>
/// Settings kept in an INI file, by default BX.ini in the installation's data folder. Connection strings are held without
/// the OLE DB provider part and get it added back only when written to the file.
/// </summary>
public class VisuSettings
{
    /// <summary>
    /// There is one logger per instance, named after the runtime type, so a subclass logs under its
    /// own name.
    /// </summary>
    private Logger Log;

    #region devareas
    #region Properties
    private FileInfo _fileName;
    public FileInfo FileName {
        get { return _fileName; }
        set { _fileName = value; }
    }
    #endregion Properties

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private string _BatchConfigConnectionString;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private string _BDEConnectionString;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private string _MaterialConnectionString;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private string _UserConnectionString;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private int _StationNo;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private GaldaTiaCultureConverter.GaldaTiaLanguageId _StartupLanguage;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private GaldaTiaCultureConverter.GaldaTiaLanguageId _SystemLanguage0;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private GaldaTiaCultureConverter.GaldaTiaLanguageId _SystemLanguage1;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private GaldaTiaCultureConverter.GaldaTiaLanguageId _SystemLanguage2;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
                 private string _VelviBexBinPath;
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
                 private string _BatchXpertBinPath;

    #region Properties
    public string BatchConfigConnectionString {
        get { return _BatchConfigConnectionString; }
        set { _BatchConfigConnectionString = value;  }
    }

    public string BDEConnectionString {
        get { return _BDEConnectionString; }
        set { _BDEConnectionString = value;  }
    }

    public string MaterialConnectionString {
        get { return _MaterialConnectionString; }
        set { _MaterialConnectionString = value;  }
    }

    public string UserConnectionString {
        get { return _UserConnectionString; }
        set { _UserConnectionString = value;  }
    }

    public int StationNo {
        get { return _StationNo; }
        set { _StationNo = value;  }
    }

    public GaldaTiaCultureConverter.GaldaTiaLanguageId StartupLanguage {
        get { return _StartupLanguage; }
        set { _StartupLanguage = value;  }
    }

    public GaldaTiaCultureConverter.GaldaTiaLanguageId SystemLanguage0 {
        get { return _SystemLanguage0; }
        set { _SystemLanguage0 = value;  }
    }

    public GaldaTiaCultureConverter.GaldaTiaLanguageId SystemLanguage1 {
        get { return _SystemLanguage1; }
        set { _SystemLanguage1 = value;  }
    }

    public GaldaTiaCultureConverter.GaldaTiaLanguageId SystemLanguage2 {
        get { return _SystemLanguage2; }
        set { _SystemLanguage2 = value;  }
    }

    public string VelviBexBinPath {
    						get { return _VelviBexBinPath; }
    						set { _VelviBexBinPath = value;  }
    					}

    public string BatchXpertBinPath {
    						get { return _BatchXpertBinPath; }
    						set { _BatchXpertBinPath = value;  }
    					}
    #endregion Properties
    #endregion devareas

    public VisuSettings() : this(new FileInfo(BxInstallation.GetDataPath() + "BX.ini"))
    {
    }

    /// <summary>
    /// Defaults are set before the file name is stored. They remain if Load finds no file, and a
    /// Save without Load writes them out.
    /// </summary>
    public VisuSettings(FileInfo fileName)
    {
        Log = new Logger(GetType().Name);

        BatchConfigConnectionString = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\GALDATIA";
        BDEConnectionString = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BDE;Data Source=.\GALDATIA";
        MaterialConnectionString = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=Material;Data Source=.\GALDATIA";
        UserConnectionString = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=Material;Data Source=.\GALDATIA";

        StartupLanguage = GaldaTiaCultureConverter.GaldaTiaLanguageId.English;
        SystemLanguage0 = GaldaTiaCultureConverter.GaldaTiaLanguageId.English;
        SystemLanguage1 = GaldaTiaCultureConverter.GaldaTiaLanguageId.German;
        SystemLanguage2 = GaldaTiaCultureConverter.GaldaTiaLanguageId.Spanish;

        VelviBexBinPath = BxInstallation.GetVelvibexBinPath();
        BatchXpertBinPath = BxInstallation.GetBatchXpertPath();

        _fileName = fileName;
    }

    public VisuSettings Load()
    {
    				// A missing file leaves all constructor defaults untouched.
    				if(!FileName.Exists)
    				{
    					return this;
    				}

    				IniFileProvider file = new IniFileProvider(FileName.FullName);
    				
    				// StationNo and the language entries are read without a fallback argument. The
    				// paths and connection strings, by contrast, pass the install paths or current
    				// values as fallbacks.
    				StationNo = file.ReadInteger("General", "StationNo");
    				VelviBexBinPath = file.ReadString("General", "VelviBexPath", BxInstallation.GetVelvibexBinPath());
    				BatchXpertBinPath = file.ReadString("General", "BatchXpertPath", BxInstallation.GetBatchXpertPath());
    				
    				// Stored values carry the provider part, so it is removed on the way in. The
    				// fallback passes through the same removal, which leaves a default without a
    				// provider unchanged.
    				BatchConfigConnectionString = RemoveSqlProvider(file.ReadString("Database", "Config", BatchConfigConnectionString));
    				BDEConnectionString = RemoveSqlProvider(file.ReadString("Database", "BDE", BDEConnectionString));
    				MaterialConnectionString = RemoveSqlProvider(file.ReadString("Database", "Material", MaterialConnectionString));
    				UserConnectionString = RemoveSqlProvider(file.ReadString("Database", "User", UserConnectionString));

    				// Casting an int to the enum is unchecked, so a number with no matching member
    				// is kept as it is.
    				StartupLanguage = (GaldaTiaCultureConverter.GaldaTiaLanguageId)file.ReadInteger("Language", "SystemLanguage");
                    SystemLanguage0 = (GaldaTiaCultureConverter.GaldaTiaLanguageId)file.ReadInteger("Language", "SysLangBXLangId_0");
                    SystemLanguage1 = (GaldaTiaCultureConverter.GaldaTiaLanguageId)file.ReadInteger("Language", "SysLangBXLangId_1");
                    SystemLanguage2 = (GaldaTiaCultureConverter.GaldaTiaLanguageId)file.ReadInteger("Language", "SysLangBXLangId_2");

    				return this;
    }

    public VisuSettings Save()
    {
        Log.Debug("saving BX.ini to filename '{0}'", FileName.FullName);

		// Unlike Load there is no existence check here; the provider is given the path whether or
		// not the file exists.
		IniFileProvider file = new IniFileProvider(FileName.FullName);

        // Sections and keys match Load one for one. Languages are written as their integer values
        // so that Load's casts read them back.
        file.Write("General", "StationNo", StationNo);
        file.Write("General", "VelviBexPath", VelviBexBinPath);
        file.Write("General", "BatchXpertPath", BatchXpertBinPath);

        file.Write("Database", "Config", PrepareSqlConnectionStringForGaldaTia(BatchConfigConnectionString));
        file.Write("Database", "BDE", PrepareSqlConnectionStringForGaldaTia(BDEConnectionString));
        file.Write("Database", "Material", PrepareSqlConnectionStringForGaldaTia(MaterialConnectionString));
        file.Write("Database", "User", PrepareSqlConnectionStringForGaldaTia(UserConnectionString));

        file.Write("Language", "SystemLanguage", (int)StartupLanguage);
        file.Write("Language", "SysLangBXLangId_0", (int)SystemLanguage0);
        file.Write("Language", "SysLangBXLangId_1", (int)SystemLanguage1);
        file.Write("Language", "SysLangBXLangId_2", (int)SystemLanguage2);

        return this;
    }

    /// <summary>
    /// Adds the provider part in front unless it is already present, and in both cases rewrites
    /// Integrated Security=True to SSPI. For example, "Integrated Security=True;Initial
    /// Catalog=BDE" becomes " Provider=SQLOLEDB.1;Integrated Security=SSPI;Initial Catalog=BDE".
    /// </summary>
    private string PrepareSqlConnectionStringForGaldaTia(string connectionString)
    {
    				if(!connectionString.Contains(" Provider=SQLOLEDB.1"))
    				{
    					return " Provider=SQLOLEDB.1;" + connectionString.Replace("Integrated Security=True", "Integrated Security=SSPI");
    				}
    				
    				return connectionString.Replace("Integrated Security=True", "Integrated Security=SSPI");
    }

    /// <summary>
    /// Removes the provider part in three passes so that its separator goes with it: first with a
    /// trailing semicolon, then with a leading one, then bare. For example,
    /// "A=1;Provider=SQLOLEDB.1" loses ";Provider=SQLOLEDB.1" in the second pass, giving "A=1",
    /// where the bare pass alone would leave "A=1;".
    /// </summary>
    private string RemoveSqlProvider(string connectionString)
    {
    				connectionString = connectionString.Replace("Provider=SQLOLEDB.1;", "");
    				connectionString = connectionString.Replace(";Provider=SQLOLEDB.1", "");
    				connectionString = connectionString.Replace("Provider=SQLOLEDB.1", "");
    				return connectionString;
    }
    #region devareas

    #endregion devareas
}
}
