using System;
using System.Collections.Generic;
using Polenter.Serialization;
using SeldaRio.Tools;
using System.IO;
using System.Xml;

namespace SeldaRio.XML
{
    /// <summary>
    /// General purpose serializer with XML document output
    /// Uses SharpSerializer to create XML document from object.
    /// 
    ///    For more details see SharpSerializer webpage: http://www.sharpserializer.com/
    /// </summary>
    public class XMLDocumentSerializer
    {
        /// <summary>
        /// Represents property that can be ignored during serialization/deserialization
        /// </summary>
        public class PropertyToIgnore
        {
            private Type _ContainingObject;
            private string _PropertyName;

            /// <summary>
            /// Type of the object that contains property
            /// </summary>
            public Type ContainingObject
            {
                get
                {
                    return _ContainingObject;
                }
                set
                {
                    _ContainingObject = value;
                }
            }
            /// <summary>
            /// Name of the property to be ignored
            /// </summary>
            public string PropertyName
            {
                get
                {
                    return _PropertyName;
                }
                set
                {
                    _PropertyName = value;
                }
            }

            /// <summary>
            /// Initializes a new instance of the PropertyToIgnore class.
            /// </summary>
            /// <param name="containingObject">Type of the object that contains property</param>
            /// <param name="propertyName">Name of the property to be ignored</param>
            public PropertyToIgnore(Type containingObject, string propertyName)
            {
                this._ContainingObject = containingObject;
                this._PropertyName = propertyName;
            }
        }

        /// <summary>
        /// Read by SetupSerializer on every call, so changes to the list apply to the next
        /// Serialize or Deserialize.
        /// </summary>
        private List<XMLDocumentSerializer.PropertyToIgnore> _PropertiesToIgnore;

        /// <summary>
        /// List of properties that are to be ignored.
        /// 
        /// Each property is identified by its name and type that contains it.
        /// 
        /// This is equivalent to SharpSerializer.PropartyProvider.PropertiesToIgnore Property
        /// 
        /// Returns a reference to List(of PropertyToIgnore)
        /// </summary>
        public List<XMLDocumentSerializer.PropertyToIgnore> PropertiesToIgnore
        {
            get
            {
                return _PropertiesToIgnore;
            }
        }

        /// <summary>
        /// Initializes a new instance of the XMLDocumentSerializer class.
        /// </summary>
        public XMLDocumentSerializer()
        {
            _PropertiesToIgnore = new List<XMLDocumentSerializer.PropertyToIgnore>();
        }


        public virtual string Serialize(object data, string ObjectNodeName)
        {
            return this.SerializeToXMLDocument(data, ObjectNodeName, "").OuterXml;
        }
        public virtual string Serialize(object data, string ObjectNodeName, string ObjectNodeXPath)
        {
            return this.SerializeToXMLDocument(data, ObjectNodeName, ObjectNodeXPath).OuterXml;
        }
        public virtual XmlDocument SerializeToXMLDocument(object data, string ObjectNodeName)
        {
            return this.SerializeToXMLDocument(data, ObjectNodeName, "");
        }


        /// <summary>
        /// Serializes object to the document parent node's subtree
        /// </summary>
        /// <param name="data">Object to serialize</param>
        /// <param name="ObjectNodeName">Serialized object root node name (use the same name for later deserialization</param>
        /// <param name="ObjectNodeXPath">Serialized object wrapper node name. Should be located under root document node
        /// eg. "Setting" or "Databases/Connection/Settings"</param>
        /// <returns>modified xmldocument</returns>
        public virtual XmlDocument SerializeToXMLDocument(object data, string ObjectNodeName, string ObjectNodeXPath)
        {
            // With no name, the runtime type name is used. This calls data.GetType(), so null data
            // throws here. When a name is given, null data goes on to the serializer.
            if (string.IsNullOrEmpty(ObjectNodeName))
            {
                ObjectNodeName = data.GetType().Name;
            }

            // Each call builds a new document, so the result holds only this object under the
            // ObjectNodeXPath path.
            XmlDocument document = new XmlDocument();
            document.AppendChild(document.CreateXmlDeclaration("1.0", "UTF-8", "yes"));
            // An empty path makes the serialized root the document element.
            // "Databases/Connection/Settings" gives three nested wrapper elements.
            XmlNode ParentNode = GetOrCreateNode(document, ObjectNodeXPath);
            using (MemoryStream Sreamdata = new MemoryStream())
            {
                // The root element name set here must be passed again to Deserialize.
                this.SetupSerializer(ObjectNodeName).Serialize(data, Sreamdata);

                XmlReaderSettings settings;
                settings = new XmlReaderSettings();
                // Fragment conformance lets the serializer output be read as a piece and appended
                // under ParentNode instead of as a standalone document.
                settings.ConformanceLevel = ConformanceLevel.Fragment;
                settings.IgnoreWhitespace = true;

                // Rewinds the stream, which the serializer left at its end.
                Sreamdata.Position = 0;

                XmlReader xmlData = XmlReader.Create(Sreamdata, settings);
                // ObjectNodeName is put inside single quotes in this XPath, so it must not contain
                // an apostrophe.
                XmlNode PreexistingNode = ParentNode.SelectSingleNode(".//*[@name='" + ObjectNodeName + "']");
                if (PreexistingNode != null)
                {
                    PreexistingNode.CreateNavigator().DeleteSelf();
                }

                ParentNode.CreateNavigator().AppendChild(xmlData);
                return document;
            }
        }


        public virtual object Deserialize(string xml, string ObjectNodeName)
        {
            XmlDocument document = new XmlDocument();
            document.XmlResolver = null;
            document.LoadXml(xml);
            return this.Deserialize(document, ObjectNodeName, "");
        }

        public virtual object Deserialize(string xml, string ObjectNodeName, string ObjectNodeXPath)
        {
            XmlDocument document = new XmlDocument();
            document.XmlResolver = null;
            document.LoadXml(xml);
            return this.Deserialize(document, ObjectNodeName, ObjectNodeXPath);
        }

        public virtual object Deserialize(XmlDocument document, string ObjectNodeName)
        {
            return this.Deserialize(document, ObjectNodeName, "");
        }

        /// <summary>
        /// ObjectNodeName is checked before document, so a blank name fails first even when
        /// document is null.
        /// </summary>
        public virtual object Deserialize(XmlDocument document, string ObjectNodeName, string ObjectNodeXPath)
        {
            if (string.IsNullOrWhiteSpace(ObjectNodeName))
            {
                throw new ArgumentException("ObjectNodeName can not be empty", "ObjectNodeName");
            }

            if (document == null)
            {
                throw new ArgumentNullException("document");
            }

            XmlNode RootNode;
            // An empty ObjectNodeXPath starts from the document element. Otherwise ObjectNodeXPath
            // must select the wrapper node written by SerializeToXMLDocument.
            if (string.IsNullOrEmpty(ObjectNodeXPath))
            {
                RootNode = document.DocumentElement;
            }
            else
            {
                RootNode = document.SelectSingleNode(ObjectNodeXPath);
            }

            // Siblings are searched first because with an empty path the object node is the
            // document element itself, a child of the document. With a wrapper path, the object is
            // a child of RootNode, handled below.
            XmlNode ObjectNode = RootNode.ParentNode.SelectSingleNode("*[@name='" + ObjectNodeName + "']");
            if (ObjectNode == null)
            {
                ObjectNode = RootNode.SelectSingleNode("*[@name='" + ObjectNodeName + "']");
                if (ObjectNode == null)
                {
                    throw new ArgumentException("Parent not found in XMLDocument", "RootNodeName");
                }
            }

            using (MemoryStream memstream = new MemoryStream())
            {
                XmlWriter xmlWriter = XmlWriter.Create(memstream);
                xmlWriter.WriteNode(ObjectNode.CreateNavigator(), true);
                // Flush before rewinding, or part of the node may still sit in the writer's buffer
                // and the serializer would read a truncated stream.
                xmlWriter.Flush();
                memstream.Position = 0;
                // RootName must equal the element name written at serialization, or
                // SharpSerializer will not find its root.
                return SetupSerializer(ObjectNodeName).Deserialize(memstream);
            }
        }

        private XmlNode GetOrCreateNode(XmlNode ParentNode, string XPath)
        {
            if (string.IsNullOrEmpty(XPath))
            {
                return ParentNode;
            }
            else
            {
                // Each '/' step is resolved as one child level, starting from ParentNode.
                string[] XPathSteps = XPath.Split('/');
                XmlNode CurrentNode = ParentNode;
                foreach (string item in XPathSteps)
                {
                    CurrentNode = XMLTools.GetOrCreateChildNode(ref CurrentNode, item);
                }
                return CurrentNode;
            }
        }

        /// <summary>
        /// A new serializer is built on every call, so the current ignore list is always the one
        /// applied.
        /// </summary>
        private SharpSerializer SetupSerializer(string RootNodeName)
        {
            SharpSerializerXmlSettings settings = new SharpSerializerXmlSettings();

            settings.AdvancedSettings.RootName = RootNodeName;

            SharpSerializer serializer = new SharpSerializer(settings);

            foreach (XMLDocumentSerializer.PropertyToIgnore PropToIgnore in _PropertiesToIgnore)
            {
                serializer.PropertyProvider.PropertiesToIgnore.Add(PropToIgnore.ContainingObject, PropToIgnore.PropertyName);
            }
            return serializer;
        }
    }
}
