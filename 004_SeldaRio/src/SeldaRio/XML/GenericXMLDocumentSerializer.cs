using System.Collections.Generic;
using Polenter.Serialization;
using System.Xml;

namespace SeldaRio.XML
{
    /// <summary>
    /// XMLDocumentSerializer for single class type
    /// </summary>
    public class GenericXMLDocumentSerializer<ObjectType> where ObjectType : class
    {
        /// <summary>
        /// Copied into a new XMLDocumentSerializer on every call, so changes to this list apply
        /// from the next call on.
        /// </summary>
        private List<XMLDocumentSerializer.PropertyToIgnore> _PropertiesToIgnore;

        /// <summary>
        /// Same as the one in XMLDocumentSerializer but using Generic type List instead of ArrayList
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
        public GenericXMLDocumentSerializer()
        {
            _PropertiesToIgnore = new List<XMLDocumentSerializer.PropertyToIgnore>();
        }

        public virtual string Serialize(ObjectType data)
        {
            // The default node name is typeof(ObjectType).Name. Deserialize without a name looks
            // for that same name, so both sides must use the same generic type.
            return this.SerializeToXMLDocument(data, typeof(ObjectType).Name).OuterXml;
        }
        public virtual string Serialize(ObjectType data, string ObjectNodeName)
        {
            return this.SerializeToXMLDocument(data, ObjectNodeName, "").OuterXml;
        }
        public virtual string Serialize(ObjectType data, string ObjectNodeName, string ObjectNodeXPath)
        {
            return this.SerializeToXMLDocument(data, ObjectNodeName, ObjectNodeXPath).OuterXml;
        }


        public virtual XmlDocument SerializeToXMLDocument(ObjectType data)
        {
            return this.SerializeToXMLDocument(data, typeof(ObjectType).Name);
        }

        public virtual XmlDocument SerializeToXMLDocument(ObjectType data, string ObjectNodeName)
        {
            return this.SerializeToXMLDocument(data, ObjectNodeName, "");
        }

        /// <summary>
        /// A fresh XMLDocumentSerializer is built per call, so calls on one instance do not share
        /// serializer state.
        /// </summary>
        public virtual XmlDocument SerializeToXMLDocument(ObjectType data, string ObjectNodeName, string ObjectNodeXPath)
        {
            XMLDocumentSerializer ser = new XMLDocumentSerializer();
            ser.PropertiesToIgnore.AddRange(this.PropertiesToIgnore);

            return ser.SerializeToXMLDocument(data, ObjectNodeName, ObjectNodeXPath);
        }


        public virtual ObjectType Deserialize(string xml)
        {
            return this.Deserialize(xml, typeof(ObjectType).Name);
        }
        public virtual ObjectType Deserialize(string xml, string ObjectNodeName)
        {
            XmlDocument document = new XmlDocument();
            // With no resolver, LoadXml does not fetch external resources referenced by the text.
            document.XmlResolver = null;
            document.LoadXml(xml);
            return this.Deserialize(document, ObjectNodeName, "");
        }
        public virtual ObjectType Deserialize(string xml, string ObjectNodeName, string ObjectNodeXPath)
        {
            XmlDocument document = new XmlDocument();
            document.XmlResolver = null;
            document.LoadXml(xml);
            return this.Deserialize(document, ObjectNodeName, ObjectNodeXPath);
        }
        public virtual ObjectType Deserialize(XmlDocument document)
        {
            return this.Deserialize(document, typeof(ObjectType).Name);
        }
        public virtual ObjectType Deserialize(XmlDocument document, string ObjectNodeName)
        {
            return this.Deserialize(document, ObjectNodeName, "");
        }
        /// <summary>
        /// Deerializes the object from specified chunk of xml document.
        /// </summary>
        /// <param name="document">The document.</param>
        /// <param name="ObjectNodeName">Name of the root node of serialized object (sharp serializer serializes the root node
        /// and this parameter should be a name of the root node). It is also a name of the object attribute created in parent node.</param>
        /// <param name="ObjectNodeXPath">The XPath expression selecting the PARENT node of the root node
        ///  of serializes object. </param>
        public virtual ObjectType Deserialize(XmlDocument document, string ObjectNodeName, string ObjectNodeXPath)
        {
            XMLDocumentSerializer ser = new XMLDocumentSerializer();
            ser.PropertiesToIgnore.AddRange(this.PropertiesToIgnore);

            // Throws InvalidCastException if the stored object is not an ObjectType.
            return (ObjectType)ser.Deserialize(document, ObjectNodeName, ObjectNodeXPath);
        }

    }
}
