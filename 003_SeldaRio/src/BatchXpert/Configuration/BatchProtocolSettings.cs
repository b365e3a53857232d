/*
 * Reads and writes the BatchProtocol program's XML config file, by default the one in the
 * BatchXpert install path. Load and Save both return the same instance, so calls can be chained.
 */
using System;
using System.Configuration;
using System.IO;
using System.Xml;

namespace SeldaRio.BatchXpert.Configuration
{
    public class BatchProtocolSettings
    {
        private FileInfo _fileName;
        public FileInfo FileName
        {
            get { return this._fileName; }
            set { this._fileName = value; }
        }
        /// <summary>
        /// The file name is appended straight onto the returned path, with no separator added.
        /// </summary>
        public BatchProtocolSettings() : this(new FileInfo(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertPath()+ "BatchXpert BatchProtocol.exe.config"))
        {
        }
        public BatchProtocolSettings(FileInfo fileName)
        {
            this._fileName = fileName;
        }
        public BatchProtocolSettings Load()
        {

            // A missing file is not an error; the instance comes back unchanged.
            if (!FileName.Exists) return this;
            StreamReader s = this.FileName.OpenText();
            string XMLText = s.ReadToEnd();
            s.Close();
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(XMLText);            
            return this;
        }
        public BatchProtocolSettings Save()
        {
            // There is no existence check here, so OpenText throws if the file is absent.
            StreamReader s = this.FileName.OpenText();

            string XMLText = s.ReadToEnd();
            s.Close();
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(XMLText);
            
            xDoc.Save(this._fileName.FullName);
            
            return this;
        }
    }
}
