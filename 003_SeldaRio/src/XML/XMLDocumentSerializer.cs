/*
 * Stores objects as XML nodes inside an XmlDocument using SharpSerializer, and reads them back.
 * Serializing builds a new document with a UTF-8 declaration, finds or creates the element path
 * given by a slash-separated XPath, and appends the serializer's output there under the root name
 * ObjectNodeName. Deserializing finds that element by its name attribute, copies it into a memory
 * stream and passes it to a serializer set up with the same root name. Both directions go through
 * SetupSerializer, so the root name and the PropertiesToIgnore entries must match between writing
 * and reading.
 */
using System;
using System.Xml;
using System.Collections.Generic;

namespace SeldaRio.XML
{
    public class XMLDocumentSerializer
    {
        List<PropertyToIgnore> _PropertiesToIgnore;
        public List<PropertyToIgnore> PropertiesToIgnore
        {
            get { return _PropertiesToIgnore; }
        }
        /// <summary>
        /// Names one property of one type that SharpSerializer skips on both write and read.
        /// </summary>
        public class PropertyToIgnore
        {
            private Type _ContainingObject;
            public Type ContainingObject
            {
                get { return _ContainingObject; }
                set { _ContainingObject = value; }
            }
            private string _PropertyName;
            public string PropertyName
            {
                get { return _PropertyName; }
                set { _PropertyName = value; }
            }

            public PropertyToIgnore(Type containingObject, string propertyName)
            {
                _ContainingObject = containingObject;
                _PropertyName = propertyName;
            }
        }

        public XMLDocumentSerializer()
        {
            _PropertiesToIgnore =
                new List<PropertyToIgnore>();
        }
        public virtual string Serialize(object data, string ObjectNodeName)
        {
            return
                SerializeToXMLDocument(data, ObjectNodeName, "").OuterXml;
        }
        public virtual string Serialize(object data, string ObjectNodeName,
            string ObjectNodeXPath)
        {
            return
                SerializeToXMLDocument(data, ObjectNodeName, ObjectNodeXPath).OuterXml;
        }
        public virtual XmlDocument SerializeToXMLDocument(object data, string ObjectNodeName)
        {
            return
                SerializeToXMLDocument(data, ObjectNodeName, "");
        }
        public virtual XmlDocument SerializeToXMLDocument(
            object data, string ObjectNodeName, string ObjectNodeXPath)
        {
            // VB string comparison treats null like an empty string, so a null or empty name falls
            // back to the runtime type name of data.
            if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(ObjectNodeName, "", false) == 0)
                ObjectNodeName = data.GetType().Name;

            XmlDocument MyDoc = new XmlDocument();
            MyDoc.AppendChild(MyDoc.CreateXmlDeclaration(
                "1.0", "UTF-8", "yes"));
            // An empty XPath returns the document itself, so the object becomes the root element.
            XmlNode myNode =
                GetOrCreateNode(MyDoc, ObjectNodeXPath);

            using (System.IO.MemoryStream memStream = new System.IO.MemoryStream())
            {
                SetupSerializer(ObjectNodeName).Serialize(data, memStream);

                XmlReaderSettings settings = new XmlReaderSettings();
                // Fragment conformance lets the serialized output be appended under an existing
                // node instead of being read as a standalone document.
                settings.ConformanceLevel = ConformanceLevel.Fragment;
                settings.IgnoreWhitespace = true;

                // Rewinds the stream that Serialize just wrote, so the reader starts at its
                // beginning.
                memStream.Position = 0;
                XmlReader reader = XmlReader.Create(memStream, settings);

                // Removes a descendant whose name attribute equals ObjectNodeName before
                // appending, so the target node does not end up with a second copy.
                XmlNode temp = myNode.SelectSingleNode(".//*[@name='" + ObjectNodeName + "']");
                if (temp != null)
                    temp.CreateNavigator().DeleteSelf();
                myNode.CreateNavigator().AppendChild(reader);
                return
                    MyDoc;
            }
        }

        public virtual object Deserialize(
            string xml, string ObjectNodeName)
        {
            XmlDocument D = new XmlDocument();
            D.LoadXml(xml);

            return
                Deserialize(D, ObjectNodeName, "");
        }
        public virtual object Deserialize(string xml, string ObjectNodeName,
            string ObjectNodeXPath)
        {
            XmlDocument D = new XmlDocument();
            D.LoadXml(xml);

            return
                Deserialize(D, ObjectNodeName, ObjectNodeXPath);
        }

        public virtual object Deserialize(
            XmlDocument document, string ObjectNodeName)
        {
            return
                Deserialize(document, ObjectNodeName, "");
        }
        public virtual object Deserialize(
            XmlDocument document, string ObjectNodeName, string ObjectNodeXPath)
        {
            if (string.IsNullOrWhiteSpace(ObjectNodeName))
                throw new ArgumentException(
                    "ObjectNodeName can not be empty", "ObjectNodeName");

            if (document == null)
                throw new ArgumentNullException("document");

            XmlNode ParentNode;
            // An empty XPath starts the search at the root element.
            if (string.IsNullOrEmpty(ObjectNodeXPath))
                ParentNode = document.DocumentElement;
            else
                ParentNode = document.SelectSingleNode(ObjectNodeXPath);

            // First looks among the target node's siblings, the node itself included. With an
            // empty XPath, the root element's parent is the document, so this finds an object that
            // SerializeToXMLDocument wrote as the root.
            XmlNode ObjectNode =
                ParentNode.ParentNode.SelectSingleNode(
                "*[@name='" + ObjectNodeName + "']");

            if (ObjectNode == null)
            {
                // Otherwise looks among the target node's children, which is where a write with an
                // XPath places the object.
                ObjectNode =
                    ParentNode.SelectSingleNode(
                    "*[@name='" + ObjectNodeName + "']");
                if (ObjectNode == null)
                    throw new ArgumentException(
                        "Parent not found in XMLDocument", "RootNodeName");
            }

            using (System.IO.MemoryStream MyStream = new System.IO.MemoryStream())
            {
                XmlWriter Writer = XmlWriter.Create(MyStream);
                Writer.WriteNode(ObjectNode.CreateNavigator(), true);
                // XmlWriter buffers its output, so without Flush the stream could be empty or cut
                // short when it is rewound.
                Writer.Flush();
                MyStream.Position = 0;
                return
                    SetupSerializer(ObjectNodeName).Deserialize(MyStream);
            }
        }

        private XmlNode GetOrCreateNode(XmlNode ParentNode, string XPath)
        {
            if (string.IsNullOrEmpty(XPath))
                return ParentNode;
            else
            {
                // Example: "Config/Items" yields Config, then Items. Each step finds or creates
                // the child under the node returned by the previous step.
                string[] Nodes = XPath.Split('/');
                XmlNode run = ParentNode;
                foreach (string xnode in Nodes)
                {
                    run = SeldaRio.Tools.XMLTools.GetOrCreateChildNode(ref run, xnode);
                }
                return run;
            }
        }

        /// <summary>
        /// Builds a new serializer on every call, so later changes to the ignore list take effect.
        /// </summary>
        private Polenter.Serialization.SharpSerializer SetupSerializer(string RootNodeName)
        {
            Polenter.Serialization.SharpSerializerXmlSettings SerializerSettings =
                new Polenter.Serialization.SharpSerializerXmlSettings();
            SerializerSettings.AdvancedSettings.RootName =
                RootNodeName;

            Polenter.Serialization.SharpSerializer S =
                new Polenter.Serialization.SharpSerializer(SerializerSettings);

            // Each entry is registered by type and property name, so a property is skipped only on
            // the given type.
            foreach (PropertyToIgnore p in _PropertiesToIgnore)
                S.PropertyProvider.PropertiesToIgnore.Add(
                    p.ContainingObject, p.PropertyName);

            return S;
        }
    }
}
