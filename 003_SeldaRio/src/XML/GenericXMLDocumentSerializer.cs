/*
 * Typed front end for XMLDocumentSerializer. Every overload funnels into SerializeToXMLDocument or
 * Deserialize with all three arguments. Those build a fresh XMLDocumentSerializer, copy this
 * instance's ignore list into it and delegate. When no node name is given, the name of ObjectType
 * is used, and an empty XPath means the document root. Deserialize converts the untyped result
 * back to ObjectType.
 */
using System.Xml;
using System.Collections.Generic;

namespace SeldaRio.XML
{
    public class GenericXMLDocumentSerializer<ObjectType>
        where ObjectType : class
    {
        List<XMLDocumentSerializer.PropertyToIgnore> _PropertiesToIgnore;
        /// <summary>
        /// The list is read-only as a property, but callers add entries to it. Entries are copied
        /// on each call, so changes apply to the next call.
        /// </summary>
        public List<XMLDocumentSerializer.PropertyToIgnore> PropertiesToIgnore
        {
            get { return _PropertiesToIgnore; }
        }

        public GenericXMLDocumentSerializer()
        {
            _PropertiesToIgnore =
                new List<XMLDocumentSerializer.PropertyToIgnore>();
        }

        public virtual string Serialize(ObjectType data)
        {
            return
                this.SerializeToXMLDocument(data, typeof(ObjectType).Name).OuterXml;
        }
        public virtual string Serialize(ObjectType data, string ObjectNodeName)
        {
            return
                this.SerializeToXMLDocument(data, ObjectNodeName, "").OuterXml;
        }
        public virtual string Serialize(ObjectType data,
            string ObjectNodeName, string ObjectNodeXPath)
        {
            return
                this.SerializeToXMLDocument(data, ObjectNodeName,
                ObjectNodeXPath).OuterXml;
        }
        public virtual XmlDocument SerializeToXMLDocument(ObjectType data)
        {
            return
                SerializeToXMLDocument(data, typeof(ObjectType).Name);
        }
        public virtual XmlDocument SerializeToXMLDocument(
            ObjectType data, string ObjectNodeName)
        {
            return
                SerializeToXMLDocument(data, ObjectNodeName, "");
        }
        public virtual XmlDocument SerializeToXMLDocument(
            ObjectType data, string ObjectNodeName, string ObjectNodeXPath)
        {
            XMLDocumentSerializer XDS = new XMLDocumentSerializer();
            XDS.PropertiesToIgnore.AddRange(this.PropertiesToIgnore);

            return
                XDS.SerializeToXMLDocument(data,
                ObjectNodeName, ObjectNodeXPath);
        }

        public virtual ObjectType Deserialize(string xml)
        {
            return Deserialize(xml, typeof(ObjectType).Name);
        }
        public virtual ObjectType Deserialize(
            string xml, string ObjectNodeName)
        {
            XmlDocument D = new XmlDocument();
            // LoadXml throws on malformed text before any node lookup happens.
            D.LoadXml(xml);

            return
                Deserialize(D, ObjectNodeName, "");
        }
        public virtual ObjectType Deserialize(string xml, string ObjectNodeName,
            string ObjectNodeXPath)
        {
            XmlDocument D = new XmlDocument();
            D.LoadXml(xml);

            return
                Deserialize(D, ObjectNodeName, ObjectNodeXPath);
        }
        public virtual ObjectType Deserialize(XmlDocument document)
        {
            return
                Deserialize(document, typeof(ObjectType).Name);
        }
        public virtual ObjectType Deserialize(
            XmlDocument document, string ObjectNodeName)
        {
            return
                Deserialize(document, ObjectNodeName, "");
        }
        public virtual ObjectType Deserialize(
            XmlDocument document, string ObjectNodeName, string ObjectNodeXPath)
        {
            XMLDocumentSerializer XDS = new XMLDocumentSerializer();
            XDS.PropertiesToIgnore.AddRange(this.PropertiesToIgnore);

            return
                Microsoft.VisualBasic.CompilerServices.Conversions.ToGenericParameter<ObjectType>(
                XDS.Deserialize(document, ObjectNodeName, ObjectNodeXPath));
        }
    }
}
