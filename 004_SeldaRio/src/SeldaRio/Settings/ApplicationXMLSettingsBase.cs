/*
 * Stores an ApplicationSettingsBase subclass as XML in a file that can hold several settings
 * objects, each keyed by its Name. SaveToStorage serializes the instance with
 * XMLDocumentSerializer, removes any earlier element with the same name attribute, and merges the
 * result into the file's document. LoadFromStorage reads that file and asks the serializer to
 * rebuild the object stored under Name. Both passes copy the shared _PropertiesToIgnore list,
 * which the constructors seed with the two storage properties so the path and user level stay out
 * of the file. The default file path comes from the exe's .NET configuration path with .config
 * replaced by .settings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration;
using System.IO;
using System.Xml;
using SeldaRio.Tools;
using SeldaRio.XML;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Polenter.Serialization;

namespace SeldaRio.Settings
{
    public abstract class ApplicationXMLSettingsBase : ApplicationSettingsBase
    {

        #region whatever

        /// <summary>
        /// Copied into each serializer created by SaveToStorage and LoadFromStorage, so entries
        /// added through AddPropertyToIgnore only affect saves and loads made after they are added.
        /// </summary>
        private List<XML.XMLDocumentSerializer.PropertyToIgnore> _PropertiesToIgnore = new List<XML.XMLDocumentSerializer.PropertyToIgnore>();

        /// <summary>
        /// The constructors derive the default Filename from this starting level.
        /// </summary>
        private ConfigurationUserLevel _ConfigurationUserLevel = ConfigurationUserLevel.PerUserRoamingAndLocal;


        [ExcludeFromSerialization]
        [Category("Settings Handling"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string Filename 
        {
			get
			{
				return _Filename;
			}

			set
			{
                
				// Ordinal, case-sensitive comparison (last argument false), so only a real change
				// raises the notification and, with AutoLoad on, calls FailSaveReload for the new
				// path.
				if (Operators.CompareString(Filename, value, false) != 0)
				{
					_Filename = value;
					OnPropertyChanged("Filename");
					if (AutoLoad)
					{
						FailSaveReload();
					}
				}
			}
		}

        private string _Filename;


        [ExcludeFromSerialization]
        [Category("Settings Handling"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ConfigurationUserLevel ConfigurationUserLevel
		{
			get
			{
				return _ConfigurationUserLevel;
			}

			set
			{
				
				if (_ConfigurationUserLevel != value)
				{
					_ConfigurationUserLevel = value;
					OnPropertyChanged("ConfigurationUserLevel");
					// The new path goes through the Filename setter, so a custom path set earlier
					// is replaced by the derived one, and that setter may itself call
					// FailSaveReload under AutoLoad.
					Filename = Conversions.ToString(GetUserConfigFileName(_ConfigurationUserLevel));
					if (AutoLoad)
					{
						FailSaveReload();
					}
				}
			}
		}

        [ExcludeFromSerialization]
        [Category("Settings Handling")]
        public override string Name
        {
			get
			{
				return base.Name;
			}

			set
			{
				base.Name = value;
			}
		}



        [ExcludeFromSerialization]
        public override ISite Site
        {
			get
			{
				return base.Site;
			}

			set
			{
				base.Site = value;
			}
		}


        [ExcludeFromSerialization]
        [Category("Settings Handling")]
        public override bool AutoLoad
        {
			get
			{
				return base.AutoLoad;
			}
			set
			{
				base.AutoLoad = value;
			}
		}


        [ExcludeFromSerialization]
        [Category("Settings Handling")]
        public override bool AutoSave
        {
			get
			{
				return base.AutoSave;
			}

			set
			{
				base.AutoSave = value;
			}
		}

		#endregion


        public ApplicationXMLSettingsBase() : base()
        {
            // Writing the backing field rather than the property skips the change notification and
            // the AutoLoad reload while the object is still being built.
            this._Filename = Conversions.ToString(this.GetUserConfigFileName(this._ConfigurationUserLevel));
            // Both storage properties are excluded so they are not written into the XML they
            // describe.
            this.AddPropertyToIgnore(this.GetType(), "ConfigurationUserLevel");
            this.AddPropertyToIgnore(this.GetType(), "Filename");
        }

        public ApplicationXMLSettingsBase(string name) : base(name)
        {
            this._Filename = Conversions.ToString(this.GetUserConfigFileName(this._ConfigurationUserLevel));
            this.AddPropertyToIgnore(this.GetType(), "ConfigurationUserLevel");
            this.AddPropertyToIgnore(this.GetType(), "Filename");
        }

        public ApplicationXMLSettingsBase(string name, string filename) : base(name)
        {
            this._Filename = Conversions.ToString(this.GetUserConfigFileName(this._ConfigurationUserLevel));
            // The explicit path replaces the derived default, but _ConfigurationUserLevel keeps
            // its default, so setting a different level later switches back to a derived path.
            this._Filename = filename;
            this.AddPropertyToIgnore(this.GetType(), "ConfigurationUserLevel");
            this.AddPropertyToIgnore(this.GetType(), "Filename");
        }

        protected void AddPropertyToIgnore(Type PropertyType, string PropertyName)
        {
            this._PropertiesToIgnore.Add(new XMLDocumentSerializer.PropertyToIgnore(PropertyType, PropertyName));
        }

        protected override void SaveToStorage()
        {
            //create XMLDocumentSerializer
            var s = new XML.XMLDocumentSerializer();
            s.PropertiesToIgnore.AddRange(_PropertiesToIgnore);
            //serialize object to xml document
            var x = s.SerializeToXMLDocument(this, this.Name);
            //laod storage file as XML
            var y = LoadXMLFromStorage();
            //check if an object already exists
            var z = y.SelectSingleNode(@".//*[@name='" + this.Name + "']");
            // An element anywhere in the file whose name attribute equals Name is taken as this
            // object's earlier save and removed from y, so repeated saves do not leave duplicates
            // before the merge.
            if (z != null) //delete if it already exists
            {
                z.CreateNavigator().DeleteSelf();
            }
            //create root element if it does not exist
            if (y.DocumentElement == null)
            {
                //create document element
                y.AppendChild(y.CreateElement("Root"));
            }
            //add new configuration XML to existing XML
            SaveXMLToStorage(XMLTools.MergeXMLDocument(y, x));
        }

        protected override ApplicationSettingsBase LoadFromStorage()
        {
            var s = new XML.XMLDocumentSerializer();
            s.PropertiesToIgnore.AddRange(this._PropertiesToIgnore);
            var d = LoadXMLFromStorage();
            //create root element if it does not exist
            if (d.DocumentElement == null)
            {
                //create document element
                d.AppendChild(d.CreateElement("Root"));
            }
            // Name selects the stored object, the same key SaveToStorage passes to
            // SerializeToXMLDocument.
            return (ApplicationSettingsBase)s.Deserialize(d, this.Name);
        }

        private XmlDocument LoadXMLFromStorage()
        {
            // A missing file yields a document with only an XML declaration and no root element,
            // which both callers then give a Root element.
            var f = new FileInfo(Filename);
            var xml = new XmlDocument();
            if (f.Exists)
            {
                xml.Load(Filename);
            }
            else
            {
                //declaration section
                XmlDeclaration dec = xml.CreateXmlDeclaration("1.0", "UTF-8", "yes");
                xml.AppendChild(dec);
            }
            return xml;
        }

        private void SaveXMLToStorage(XmlDocument serializedData)
        {
            //create recursive folder structure if not existant
            new FileInfo(Filename).Directory.Create();
            // Directory.Create builds any missing parent folders and does nothing if they already
            // exist, so the first save can write to a new location.
            serializedData.Save(Filename);
        }

        protected override bool SettingsExistInStorage()
        {
            // This checks only for the file, not for an element stored under this Name.
            return new FileInfo(Filename).Exists;
        }

        private object GetUserConfigFileName(ConfigurationUserLevel userLevel)
        {
            string s;
            try
            {
                // For None this is the exe's own .config; the per-user levels give a user.config
                // path under the user profile.
                s = ConfigurationManager.OpenExeConfiguration(userLevel).FilePath;
            }
            catch (ConfigurationException ex)
            {
                // When the configuration cannot be opened, the file path carried by the exception
                // is used instead; the ProjectData calls follow Visual Basic's error-object
                // handling.
                ProjectData.SetProjectError(ex);
                s = ex.Filename;
                ProjectData.ClearProjectError();
            }
            // Cuts at the last .config, found case-insensitively through ToLower, and appends
            // .settings, e.g. C:\App\app.exe.config becomes C:\App\app.exe.settings.
            return s.Substring(0, s.ToLower().LastIndexOf(@".config")) + ".settings";
        }
    }
}
