/*
 * Base for settings classes stored in an XML configuration file. It holds the file location and
 * raises PropertyChanged when that location changes. Its helpers find or add setting elements,
 * each with a name attribute and a value child, under a given parent node. The helpers only edit
 * the in-memory document, and writing it to disk is left to the caller.
 */
using System.ComponentModel;
using System.IO;
using System.Xml;

namespace SeldaRio.BatchXpert
{
  public class XmlSettingsBase : INotifyPropertyChanged
  {
    private FileInfo _fileName;

    public XmlSettingsBase(FileInfo fileName)
    {
      this._fileName = fileName;
    }

    public FileInfo FileName
    {
      get
      {
        return this._fileName;
      }
      set
      {
        this._fileName = value;
        this.OnNotifyPropertyChanged("FileName");
      }
    }

    /// <summary>
    /// Builds a new document with a configuration root that has empty sectionGroup and
    /// applicationSettings children.
    /// </summary>
    protected XmlDocument CreateEmptyXML()
    {
      XmlDocument doc = new XmlDocument();
      doc.CreateXmlDeclaration("1.0", "UTF-8", "yes");

      XmlNode rootNode = doc.CreateElement("configuration");
      doc.AppendChild(rootNode);

      XmlNode sectGroupNode = doc.CreateElement("sectionGroup");
      rootNode.AppendChild(sectGroupNode);

      XmlNode appSetNode = doc.CreateElement("applicationSettings");
      rootNode.AppendChild(appSetNode);

      return doc;
    }

    protected XmlNode GetOrCreateNode(XmlNode ParentNode, string Name)
    {
      // Name is used as an XPath relative to the parent, so the first matching child is reused and
      // a missing one is appended at the end.
      XmlNode ret = ParentNode.SelectSingleNode(Name);
      if (ret == null)
      {
        ret = ParentNode.OwnerDocument.CreateElement(Name);
        ParentNode.AppendChild(ret);
      }
      return ret;
    }

    /// <summary>
    /// Reading can change the document. For Name "CpuSlot" with default "2" and no such setting, it
    /// appends &lt;setting name="CpuSlot"&gt;&lt;value&gt;2&lt;/value&gt;&lt;/setting&gt; and
    /// returns "2". An existing value is returned as it is, even when empty, and the default is
    /// then ignored.
    /// </summary>
    protected string GetOrCreateSetting(XmlNode ParentNode, string Name, string DefaultValue)
    {
      XmlDocument doc = ParentNode.OwnerDocument;
      XmlNode settNode = ParentNode.SelectSingleNode("setting[@name=\"" + Name + "\"]");
      if (settNode == null)
      {
        settNode = doc.CreateElement("setting");
        XmlAttribute attrib = doc.CreateAttribute("name");
        attrib.Value = Name;
        settNode.Attributes.Append(attrib);
        ParentNode.AppendChild(settNode);
      }

      XmlNode valueNode = settNode.SelectSingleNode("value");
      if (valueNode == null)
      {
        valueNode = doc.CreateElement("value");
        valueNode.InnerText = DefaultValue;
        settNode.AppendChild(valueNode);
      }

      return valueNode.InnerText;
    }

    protected void SetOrCreateSetting(XmlNode ParentNode, string Name, string Value)
    {
      XmlDocument doc = ParentNode.OwnerDocument;
      XmlNode settNode = ParentNode.SelectSingleNode("setting[@name=\"" + Name + "\"]");
      if (settNode == null)
      {
        settNode = doc.CreateElement("setting");
        XmlAttribute attrib = doc.CreateAttribute("name");
        attrib.Value = Name;
        settNode.Attributes.Append(attrib);
        ParentNode.AppendChild(settNode);
      }

      XmlNode valueNode = settNode.SelectSingleNode("value");
      if (valueNode == null)
      {
        valueNode = doc.CreateElement("value");
        settNode.AppendChild(valueNode);
      }
      // Unlike GetOrCreateSetting, the value is always overwritten, whether the nodes were found
      // or just created.
      valueNode.InnerText = Value;
    }

    protected void OnNotifyPropertyChanged(string propertyName)
    {
      // The handler is copied to a local so it cannot become null between the check and the call.
      PropertyChangedEventHandler handler = this.PropertyChanged;
      if (handler != null)
        handler(this, new PropertyChangedEventArgs(propertyName));
    }

    public event PropertyChangedEventHandler PropertyChanged;
  }
}
