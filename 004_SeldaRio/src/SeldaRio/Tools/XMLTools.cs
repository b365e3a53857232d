using System.Xml;

namespace SeldaRio.Tools
{
    /// <summary>
    /// XML helper methods
    /// </summary>
    /// <remarks></remarks>
    public class XMLTools
    {

        public XMLTools()
        {}

        /// <summary>
        /// Return the Child nodes named ChildNode of a node, or create it if it does not exist.
        /// </summary>
        /// <param name="Node"></param>
        /// <param name="ChildNode"></param>
        /// <returns></returns>
        /// <remarks>http://www.vb2themax.com/HtmlDoc/Function/VB2TheMax/SuperDataHandling/XML/XmlNodeEx_GetOrCreateChildNode.htm</remarks>
        public static XmlNode GetOrCreateChildNode(ref XmlNode Node, string ChildNode)
        {

            // ChildNode is used as an XPath step, so it must be a valid name; only the first match
            // is returned.
            XmlNode mychild = Node.SelectSingleNode("./" + ChildNode);
            XmlDocument myDoc;

            // A document has no OwnerDocument, so it must create the node itself.
            if (Node.NodeType == XmlNodeType.Document)
            {
                myDoc = (XmlDocument)Node;
            } else
            {
                myDoc = Node.OwnerDocument;
            }

            if (mychild == null)
            {
                mychild = Node.AppendChild(myDoc.CreateNode(XmlNodeType.Element, ChildNode, string.Empty));
            }

            return mychild;
        }

        /// <summary>
        /// Merges to Documents into one
        /// </summary>
        /// <param name="Document1"></param>
        /// <param name="Document2"></param>
        /// <returns></returns>
        /// <remarks>http://www.vb2themax.com/HtmlDoc/Function/VB2TheMax/SuperDataHandling/XML/XmlDocumentEx_Merge.htm</remarks>
        public static XmlDocument MergeXMLDocument(XmlDocument Document1, XmlDocument Document2) {

            XmlDocument ret = new XmlDocument();
            // Null resolver stops the reload of Document1 from fetching external resources.
            ret.XmlResolver = null;
            ret.LoadXml(Document1.OuterXml);

            foreach (XmlNode overnode in Document2 .ChildNodes)
            {
                XmlNode importNode = ret.ImportNode(overnode, true);
                // A second declaration cannot be placed inside an element, so it is skipped;
                // everything else, including Document2's root, becomes a child of Document1's
                // root.
                if (!(importNode is XmlDeclaration))
                {
                    ret.DocumentElement.AppendChild(importNode);
                }

            }
            return ret;
        }

    }

}
