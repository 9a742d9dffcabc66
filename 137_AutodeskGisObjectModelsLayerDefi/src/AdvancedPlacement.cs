/*
 * Holds one numeric scale limit that is read from and written back to layer-definition XML. The
 * node constructor walks the child elements and parses a ScaleLimit element. AddToDom writes it
 * only when it differs from 1. Clone serializes into a scratch document and parses that back,
 * giving an independent copy.
 */
using System.Xml;
using System.Globalization;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class AdvancedPlacement : LayerDefinitionObject
    {
        private double _ScaleLimit_Default = 1.0;
        private double _ScaleLimit = 1;
        private bool _ScaleLimit_Required;

        public AdvancedPlacement()
        {
        }

        public AdvancedPlacement(XmlNode node)
            : base(node)
        {
            // Children are matched by name. Unrecognised elements, text and comments fall through
            // the switch, and a repeated ScaleLimit leaves the last value.
            XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
                    case "ScaleLimit":
                        this.CreateScaleLimit(child);
                        break;

                }
                child = child.NextSibling;
            }
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            this.AddScaleLimitToDom(doc, node, "ScaleLimit");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement el = doc.CreateElement("AdvancedPlacement", "");
            doc.AppendChild(el);
            this.AddToDom(doc, el);
            return new AdvancedPlacement(el);
        }

        public double ScaleLimit
        {
            get { return this._ScaleLimit; }
            set
            {
                this._ScaleLimit = value;
                OnPropertyChanged("ScaleLimit");
            }
        }

        private void AddScaleLimitToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // The element is omitted when the value equals the default of 1, so reading that XML
            // back falls to the field initializer and still gives 1.
            if (this._ScaleLimit_Required || this._ScaleLimit != this._ScaleLimit_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                // Invariant culture keeps the decimal point: 2.5 becomes "2.5" even where the
                // current culture would write "2,5".
                el.InnerText = this._ScaleLimit.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(el);
            }
        }

        private void CreateScaleLimit(System.Xml.XmlNode node)
        {
            // Throws FormatException on text that is not an invariant-culture number. It goes
            // through the property, so a change notice is raised.
            this.ScaleLimit = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }
    }
}
