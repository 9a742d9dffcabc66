/*
 * Turns an area rule's XML into an observable object and writes it back. The XmlNode constructor
 * lets the base type read its own content, then picks out the AreaSymbolization2D and
 * ExtendedData1 children. AddToDom writes the base content followed by those two elements. The
 * symbolization is a child model whose ModelChanged events go to OnChildModelChanged, and Clone
 * copies the rule by writing it to a fresh document and parsing that back.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class AreaRule : Rule
    {
        #region Constructors
        
        public AreaRule()
        {
        }

        public AreaRule(XmlNode node)
            : base(node)
        {
            // Only direct children are visited; other element names are skipped, and a repeated
            // element replaces the value read before it.
            for (XmlNode ChildCurrent = node.FirstChild; ChildCurrent != null; ChildCurrent = ChildCurrent.NextSibling)
            {
                switch (ChildCurrent.Name)
                {
                    case "AreaSymbolization2D":
                        CreateAreaSymbolization2D(ChildCurrent);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(ChildCurrent);
                        break;
                }
            }
        }
        #endregion

        #region Initialize Complex Members

        /// <summary>
        /// Supplies a fresh AreaSymbolizationFill through the property setter, so it is subscribed
        /// to just like one read from XML.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            this.AreaSymbolization2D = new AreaSymbolizationFill();
        }
        #endregion

        #region ModelEntity Interface

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Base content is written first, so its elements come before the symbolization and
            // extended data in the output.
            base.AddToDom(doc, node);
            AddAreaSymbolization2DToDom(doc, node, "AreaSymbolization2D");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            // Copies by round trip: the rule is serialized under an AreaRule root in a throwaway
            // document, and the XmlNode constructor rebuilds child objects from that XML rather
            // than reusing the original's.
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("AreaRule", "");
            doc.AppendChild(node);

            this.AddToDom(doc, node);

            return new AreaRule(node);
        }
        #endregion

        #region Properties

        private AreaSymbolizationFill _AreaSymbolization2D;
        public AreaSymbolizationFill AreaSymbolization2D
        {
            get { return _AreaSymbolization2D; }
            set
            {
                // The old child is unhooked before it is replaced, so a discarded symbolization no
                // longer reaches this rule's change handler; null is accepted and leaves nothing
                // subscribed.
                if (_AreaSymbolization2D != null)
                {
                    _AreaSymbolization2D.ModelChanged -= OnChildModelChanged;
                }

                _AreaSymbolization2D = value;
                OnPropertyChanged("AreaSymbolization2D");

                if (_AreaSymbolization2D != null)
                {
                    _AreaSymbolization2D.ModelChanged += OnChildModelChanged;
                }
            }
        }
        private void AddAreaSymbolization2DToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null symbolization produces no element.
            if (_AreaSymbolization2D != null)
            {
                XmlElement e = doc.CreateElement(name, "");
                parent.AppendChild(e);
                _AreaSymbolization2D.AddToDom(doc, e);
            }
        }
        private void CreateAreaSymbolization2D(XmlNode node)
        {
            this.AreaSymbolization2D = new AreaSymbolizationFill(node);
        }

        private string _ExtendedData1 = "";
        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set
            {
                _ExtendedData1 = value;
                OnPropertyChanged("ExtendedData1");
            }
        }
        private bool _ExtendedData1_Required = false;
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // The value is raw markup, written with InnerXml rather than InnerText, so it must be
            // well-formed XML content or the assignment throws; an empty string omits the element.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerXml = _ExtendedData1;
                parent.AppendChild(e);
            }
        }
        private void CreateExtendedData1(XmlNode node)
        {
            // InnerXml keeps nested elements, so <a>1</a> is stored as that markup and not as the
            // text 1.
            this.ExtendedData1 = node.InnerXml;
        }
        #endregion
    }
}
