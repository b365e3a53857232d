/*
 * Points at one XML config file in the install directory and offers chainable Load and Save, each
 * returning the same instance. Both methods read the whole file as text and parse it into an
 * XmlDocument, and only Save writes anything back.
 */
using SeldaRio.BatchXpert.Environment;
using System.IO;
using System.Xml;

namespace SeldaRio.BatchXpert.Configuration {
/// <summary>
/// Wraps WeldeNia.exe.config in the install directory; the file name is appended straight to the
/// install path.
/// </summary>
public class BatchConfiguratorSettings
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

    public BatchConfiguratorSettings() : this(new FileInfo(BxInstallation.GetBatchXpertPath() + "WeldeNia.exe.config"))
    {
    }

    public BatchConfiguratorSettings(FileInfo fileName)
    {
        _fileName = fileName;
    }

    public BatchConfiguratorSettings Load()
    {
    				// A missing file is not an error here: Load returns before opening anything. A
    				// file that exists but is not well-formed XML makes LoadXml throw out of Load.
    				if(!FileName.Exists)
    				{
    					return this;
    				}

    				StreamReader reader = FileName.OpenText();
    				string xml = reader.ReadToEnd();
    				reader.Close();

    				XmlDocument document = new XmlDocument();
    				// With a null resolver, external DTDs and entities are not fetched while
    				// parsing.
    				document.XmlResolver = null;
    				document.LoadXml(xml);

    				return this;
    }

    public BatchConfiguratorSettings Save()
    {
    				// Save has no existence check, so OpenText throws FileNotFoundException when
    				// the file is absent. The parsed document is written back to the same path in
    				// XmlDocument's own formatting.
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
