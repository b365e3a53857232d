/*
 * Keeps the Material Management connection string, stored in that program's .exe.config file in
 * the BatchXpert install path. The constructor sets a default value. Load replaces it with the
 * file's named connectionStrings entry when the file exists. Save writes the current value back
 * into that same entry and rewrites the rest of the loaded XML to the same path.
 */
using System;
using System.Configuration;
using System.Xml;
using System.IO;

namespace SeldaRio.BatchXpert.Configuration
{
    public class MaterialConfiguratorSettings
    {        
        private FileInfo _fileName;        
        private string _MaterialConnectionString;
        public FileInfo FileName
        {
            get { return this._fileName; }
            set { this._fileName = value; }
        }
        public string MaterialConnectionString
        {
            get
            {
                return this._MaterialConnectionString;
            }
            set
            {
                this._MaterialConnectionString = value;
            }
        }
        public MaterialConfiguratorSettings() : this(new FileInfo(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertPath() + "BatchXpert Material Management.exe.config"))
        {
        }
        public MaterialConfiguratorSettings(FileInfo fileName)
        {
            // This default stays in effect when Load finds no file, since Load then returns before
            // reading anything.
            this._MaterialConnectionString = @"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=Material;Data Source=.\GALDATIA";
            this._fileName = fileName;
        }
        public MaterialConfiguratorSettings Load()
        {

            if (!FileName.Exists) return this;
            StreamReader s = this.FileName.OpenText();
            string XMLText = s.ReadToEnd();
            s.Close();
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(XMLText);
            // Matches the add element by its name attribute; when none exists SelectSingleNode
            // returns null and the next line throws.
            XmlNode node = xDoc.SelectSingleNode("configuration/connectionStrings/add[@name=\"BatchXpert_Material_Management.My.MySettings.MaterialConnectionString\"]");
            XmlAttribute att = node.Attributes["connectionString"];
            this.MaterialConnectionString = att.Value;

            return this;
        }
        public MaterialConfiguratorSettings Save()
        {
            // Save only edits an existing entry and never creates the file or the element, so both
            // must already exist or this throws.
            StreamReader s = this.FileName.OpenText();

            string XMLText = s.ReadToEnd();
            s.Close();
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(XMLText);
            XmlNode node = xDoc.SelectSingleNode("configuration/connectionStrings/add[@name=\"BatchXpert_Material_Management.My.MySettings.MaterialConnectionString\"]");
            XmlAttribute att = node.Attributes["connectionString"];
            att.Value = MaterialConnectionString;
            
            xDoc.Save(this._fileName.FullName);
                        
            
            return this;
        }

    }
}
