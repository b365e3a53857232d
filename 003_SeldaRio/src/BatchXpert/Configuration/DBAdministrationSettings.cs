/*
 * Holds the path of the DB administration tool's .exe.config, by default the install path with the
 * file name appended directly. It offers chainable Load and Save that parse that XML file, and
 * Save writes the parsed document back to the same path.
 */
using SeldaRio.BatchXpert.Environment;
using System.IO;
using System.Xml;

namespace SeldaRio.BatchXpert.Configuration {
public class DBAdministrationSettings
{

    #region devareas
    #region Properties
    private FileInfo _fileName;
    public FileInfo FileName {
        get { return _fileName; }
        set { _fileName = value; }
    }
    #endregion Properties
    #endregion devareas

    public DBAdministrationSettings() : this(new FileInfo(BxInstallation.GetBatchXpertPath() + "BatchXpert DB Administration Tool.exe.config"))
    {
    }

    public DBAdministrationSettings(FileInfo fileName)
    {
        _fileName = fileName;
    }

    public DBAdministrationSettings Load()
    {
    				// When the file does not exist, the instance comes back unchanged with no
    				// exception; otherwise malformed XML makes LoadXml throw.
    				if(!FileName.Exists)
    				{
    					return this;
    				}

    				StreamReader reader = FileName.OpenText();
    				string xml = reader.ReadToEnd();
    				reader.Close();

    				XmlDocument document = new XmlDocument();
    				document.XmlResolver = null;
    				document.LoadXml(xml);

    				return this;
    }

    public DBAdministrationSettings Save()
    {
    				// Unlike Load there is no existence check here, so OpenText throws
    				// FileNotFoundException when the file is absent.
    				StreamReader reader = FileName.OpenText();
    				string xml = reader.ReadToEnd();
    				reader.Close();

    				XmlDocument document = new XmlDocument();
    				document.XmlResolver = null;
    				document.LoadXml(xml);

    				document.Save(_fileName.FullName);
    				return this;
    }
    #region devareas
    #endregion devareas
}
}
