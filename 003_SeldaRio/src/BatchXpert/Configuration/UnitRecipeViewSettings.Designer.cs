using Microsoft.VisualBasic.CompilerServices;
using SeldaRio.BatchXpert.Environment;
using System.IO;
using System.Xml;

namespace SeldaRio.BatchXpert.Configuration
{
  public class UnitRecipeViewSettings
  {
    private FileInfo _fileName;
    private string _BatchConfigConnectionString;
    private int _CpuSlot;

    public FileInfo FileName
    {
      get
      {
        FileInfo fileName = this._fileName;
        return fileName;
      }
      set => this._fileName = value;
    }

    public string BatchConfigConnectionString
    {
      get
      {
        string connectionString = this._BatchConfigConnectionString;
        return connectionString;
      }
      set => this._BatchConfigConnectionString = value;
    }

    public int CpuSlot
    {
      get
      {
        int cpuSlot = this._CpuSlot;
        return cpuSlot;
      }
      set => this._CpuSlot = value;
    }

    public UnitRecipeViewSettings()
      : this(new FileInfo(BxInstallation.GetBatchXpertPath() + "BatchXpert UnitRecipeView.exe.config"))
    {
    }

    public UnitRecipeViewSettings(FileInfo fileName)
    {
      this._BatchConfigConnectionString = "Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=BatchConfig;Data Source=.\\GALDATIA";
      this._CpuSlot = 2;
      this._fileName = fileName;
    }

    public UnitRecipeViewSettings Load()
    {
      if (!this.FileName.Exists)
        return this;
      StreamReader streamReader = this.FileName.OpenText();
      string end = streamReader.ReadToEnd();
      streamReader.Close();
      XmlDocument xmlDocument = new XmlDocument();
      xmlDocument.LoadXml(end);
      this.BatchConfigConnectionString = xmlDocument.SelectSingleNode("configuration/applicationSettings/BatchXpert_UnitRecipeView.My.MySettings/setting[@name=\"ConnectionString\"]/value").InnerText;
      this.CpuSlot = Conversions.ToInteger(xmlDocument.SelectSingleNode("configuration/applicationSettings/BatchXpert_UnitRecipeView.My.MySettings/setting[@name=\"CpuSlot\"]/value").InnerText);
      return this;
    }

    public UnitRecipeViewSettings Save()
    {
      StreamReader streamReader = this.FileName.OpenText();
      string end = streamReader.ReadToEnd();
      streamReader.Close();
      XmlDocument xmlDocument = new XmlDocument();
      xmlDocument.LoadXml(end);
      XmlNode xmlNode = xmlDocument.SelectSingleNode("configuration/applicationSettings/BatchXpert_UnitRecipeView.My.MySettings/setting[@name=\"ConnectionString\"]/value");
      xmlNode.InnerText = this.BatchConfigConnectionString;
      xmlNode = xmlDocument.SelectSingleNode("configuration/applicationSettings/BatchXpert_UnitRecipeView.My.MySettings/setting[@name=\"CpuSlot\"]/value");
      xmlNode.InnerText = Conversions.ToString(this.CpuSlot);
      xmlDocument.Save(this._fileName.FullName);
      return this;
    }
  }
}
