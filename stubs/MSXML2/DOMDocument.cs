// Stand-in for Microsoft XML Core Services (MSXML2, COM): the DOM document, its elements,
// attributes and node lists, with the members the LandXML code calls, over System.Xml.
// CreateObject("Microsoft.XMLDOM") finds the document class by its ProgId.
using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;

namespace MSXML2
{
    public class IXMLDOMNode
    {
        internal readonly XmlNode Node;
        internal IXMLDOMNode(XmlNode node) { Node = node; }

        internal static IXMLDOMNode Wrap(XmlNode n) =>
            n == null ? null : n is XmlElement ? new IXMLDOMElement(n) : n is XmlAttribute ? new IXMLDOMAttribute(n) : new IXMLDOMNode(n);
        internal static string Str(object v) => Convert.ToString(v, CultureInfo.InvariantCulture);

        public IXMLDOMNodeList childNodes => new IXMLDOMNodeList(Node.ChildNodes);
        public IXMLDOMNamedNodeMap attributes => Node.Attributes == null ? null : new IXMLDOMNamedNodeMap(Node.Attributes);
        public string baseName => Node.LocalName;
        public string nodeName => Node.Name;
        public string text { get => Node.InnerText; set => Node.InnerText = value; }
        public object appendChild(object child) { Node.AppendChild(((IXMLDOMNode)child).Node); return child; }
        /// <summary>
        /// The query string is evaluated as XPath by System.Xml. MSXML's Microsoft.XMLDOM document
        /// takes XSL Patterns by default unless its SelectionLanguage is changed.
        /// </summary>
        public IXMLDOMNode selectSingleNode(string queryString) => Wrap(Node.SelectSingleNode(queryString));
    }

    public class IXMLDOMElement : IXMLDOMNode
    {
        internal IXMLDOMElement(XmlNode node) : base(node) { }
        public void setAttribute(string name, object value) => ((XmlElement)Node).SetAttribute(name, Str(value));
        public object getAttribute(string name) => ((XmlElement)Node).HasAttribute(name) ? ((XmlElement)Node).GetAttribute(name) : null;
        public object setAttributeNode(object attribute) => Wrap(((XmlElement)Node).SetAttributeNode((XmlAttribute)((IXMLDOMNode)attribute).Node));
    }

    public class IXMLDOMAttribute : IXMLDOMNode
    {
        internal IXMLDOMAttribute(XmlNode node) : base(node) { }
        public object value { get => Node.Value; set => Node.Value = Str(value); }
    }

    public class IXMLDOMNodeList
    {
        private readonly XmlNodeList list;
        internal IXMLDOMNodeList(XmlNodeList list) { this.list = list; }
        public IXMLDOMNode this[int index] => Wrap(list[index]);
        public int length => list.Count;
        private static IXMLDOMNode Wrap(XmlNode n) => IXMLDOMNode.Wrap(n);
    }

    public class IXMLDOMNamedNodeMap
    {
        private readonly XmlAttributeCollection list;
        internal IXMLDOMNamedNodeMap(XmlAttributeCollection list) { this.list = list; }
        public IXMLDOMNode this[int index] => IXMLDOMNode.Wrap(list[index]);
        public int length => list.Count;
    }

    [ComVisible(true), ProgId("Microsoft.XMLDOM")]
    public class DOMDocument : IXMLDOMNode
    {
        public DOMDocument() : base(new XmlDocument()) { }
        private XmlDocument Doc => (XmlDocument)Node;

        /// <summary>Loading is always synchronous here.</summary>
        public bool async { get; set; } = true;
        public IXMLDOMElement documentElement => (IXMLDOMElement)Wrap(Doc.DocumentElement);

        public bool load(object source)
        {
            // The source is always turned into text and loaded as a path or URL. A stream or
            // another DOM document, which MSXML can load from, becomes its type name here, so the
            // load fails.
            try { Doc.Load(Str(source)); return true; }
            catch (Exception e) when (e is XmlException || e is IOException || e is UnauthorizedAccessException) { return false; }
        }

        public bool loadXML(string xml)
        {
            try { Doc.LoadXml(xml); return true; }
            catch (XmlException) { return false; }
        }

        public IXMLDOMElement createElement(string tagName) => new IXMLDOMElement(Doc.CreateElement(tagName));
        public IXMLDOMAttribute createAttribute(string name) => new IXMLDOMAttribute(Doc.CreateAttribute(name));
        public void Save(object destination) => Doc.Save(Str(destination));
    }
}
