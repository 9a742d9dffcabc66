/*
 * Maps a composite rule between XML and an observable object in the same way as the other rule
 * types. The base type handles its own content first, and this type adds a CompositeSymbolization
 * child and raw ExtendedData1 markup. AddToDom writes them back in that fixed order, whatever
 * order the input had. Clone rebuilds an independent copy by serializing to a new document and
 * parsing that result.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class CompositeRule : Rule
    {
        #region Constructors
        
        public CompositeRule()
        {
        }

        public CompositeRule(XmlNode node)
            : base(node)
        {
            // Unknown child names are ignored, and a second CompositeSymbolization or
            // ExtendedData1 element overwrites the first.
            for (XmlNode ChildCurrent = node.FirstChild; ChildCurrent != null; ChildCurrent = ChildCurrent.NextSibling)
            {
                switch (ChildCurrent.Name)
                {
                    case "CompositeSymbolization":
                        CreateCompositeSymbolization(ChildCurrent);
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
        /// Assigns through the setter so the new CompositeSymbolization is wired to
        /// OnChildModelChanged.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            this.CompositeSymbolization = new CompositeSymbolization();
        }
        #endregion

        #region ModelEntity Interface

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Base elements are written before CompositeSymbolization and ExtendedData1.
            base.AddToDom(doc, node);
            AddCompositeSymbolizationToDom(doc, node, "CompositeSymbolization");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            // The root is named CompositeRule to match what the XmlNode constructor reads back;
            // the copy gets new child objects built from the XML.
            XmlDocument d = new XmlDocument();
            XmlElement node = d.CreateElement("CompositeRule", "");
            d.AppendChild(node);

            this.AddToDom(d, node);

            return new CompositeRule(node);
        }
        #endregion

        #region Properties

        private CompositeSymbolization _CompositeSymbolization;
        public CompositeSymbolization CompositeSymbolization
        {
            get { return _CompositeSymbolization; }
            set
            {
                // Detaches the previous symbolization first, so only the current child forwards
                // ModelChanged to this rule.
                if (_CompositeSymbolization != null)
                {
                    _CompositeSymbolization.ModelChanged -= OnChildModelChanged;
                }

                _CompositeSymbolization = value;
                OnPropertyChanged("CompositeSymbolization");

                if (_CompositeSymbolization != null)
                {
                    _CompositeSymbolization.ModelChanged += OnChildModelChanged;
                }
            }
        }
        private void AddCompositeSymbolizationToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // When the symbolization is null, nothing is written for it.
            if (_CompositeSymbolization != null)
            {
                XmlElement e = doc.CreateElement(name, "");
                parent.AppendChild(e);
                _CompositeSymbolization.AddToDom(doc, e);
            }
        }
        private void CreateCompositeSymbolization(XmlNode node)
        {
            CompositeSymbolization = new CompositeSymbolization(node);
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
            // Written only when non-empty, because the required flag is false; the string goes in
            // as InnerXml, so malformed markup throws here.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerXml = _ExtendedData1;
                parent.AppendChild(e);
            }
        }
        private void CreateExtendedData1(XmlNode node)
        {
            // Stores the element's inner markup verbatim, including any nested tags.
            ExtendedData1 = node.InnerXml;
        }
        #endregion
    }
}
