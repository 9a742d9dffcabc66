/*
 * Holds the red, green and blue channel bands of a grid colour setting, each a ChannelBand child
 * model. The XmlNode constructor reads RedBand, GreenBand and BlueBand elements in any order, and
 * AddToDom writes them back in red, green, blue order. Each band setter moves the ModelChanged
 * subscription from the old band to the new one, so edits inside a band reach OnChildModelChanged.
 * Clone copies by XML round trip.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class GridColorBands : LayerDefinitionObject
    {
        #region Constructors
        
        public GridColorBands()
        {
        }

        public GridColorBands(XmlNode node)
            : base(node)
        {
            // Any child other than the three band names is skipped; a repeated band element
            // replaces the band read earlier.
            for (XmlNode ChildCurrent = node.FirstChild; ChildCurrent != null; ChildCurrent = ChildCurrent.NextSibling)
            {
                switch (ChildCurrent.Name)
                {
                    case "RedBand":
                        CreateRedBand(ChildCurrent);
                        break;
                    case "GreenBand":
                        CreateGreenBand(ChildCurrent);
                        break;
                    case "BlueBand":
                        CreateBlueBand(ChildCurrent);
                        break;
                }
            }
        }
        #endregion

        #region Initialize Complex Members

        /// <summary>
        /// Gives each channel a fresh ChannelBand through its setter, so all three are subscribed
        /// to.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            this.RedBand = new ChannelBand();
            this.GreenBand = new ChannelBand();
            this.BlueBand = new ChannelBand();
        }
        #endregion

        #region ModelEntity Interface


        /// <summary>
        /// base.AddToDom is not called here, so the output holds only the band elements, and a null
        /// band is left out.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddRedBandToDom(doc, node, "RedBand");
            AddGreenBandToDom(doc, node, "GreenBand");
            AddBlueBandToDom(doc, node, "BlueBand");
        }

        public override LayerDefinitionObject Clone()
        {
            // Serializes into a throwaway document under a GridColorBands root and rebuilds from
            // it, so the copy's bands are new ChannelBand objects.
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("GridColorBands", "");
            doc.AppendChild(node);

            this.AddToDom(doc, node);

            return new GridColorBands(node);
        }
        #endregion

        #region Properties

        private ChannelBand _RedBand;
        public ChannelBand RedBand
        {
            get { return _RedBand; }
            set
            {
                // Unsubscribe before replacing, then subscribe to the new band; without the first
                // step, a removed band would keep raising change events on this object.
                if (_RedBand != null)
                {
                    _RedBand.ModelChanged -= OnChildModelChanged;
                }

                _RedBand = value;
                OnPropertyChanged("RedBand");

                if (_RedBand != null)
                {
                    _RedBand.ModelChanged += OnChildModelChanged;
                }
            }
        }
        private void AddRedBandToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null red band writes no RedBand element.
            if (_RedBand != null)
            {
                XmlElement e = doc.CreateElement(name, "");
                parent.AppendChild(e);
                _RedBand.AddToDom(doc, e);
            }
        }
        private void CreateRedBand(XmlNode node)
        {
            this.RedBand = new ChannelBand(node);
        }

        private ChannelBand _GreenBand;
        public ChannelBand GreenBand
        {
            get { return _GreenBand; }
            set
            {
                // Same hand-over as the red band: the old green band is unhooked and the new one
                // hooked.
                if (_GreenBand != null)
                {
                    _GreenBand.ModelChanged -= OnChildModelChanged;
                }

                _GreenBand = value;
                OnPropertyChanged("GreenBand");

                if (_GreenBand != null)
                {
                    _GreenBand.ModelChanged += OnChildModelChanged;
                }
            }
        }
        private void AddGreenBandToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Skipped when the green band is null.
            if (_GreenBand != null)
            {
                XmlElement e = doc.CreateElement(name, "");
                parent.AppendChild(e);
                _GreenBand.AddToDom(doc, e);
            }
        }
        private void CreateGreenBand(XmlNode node)
        {
            this.GreenBand = new ChannelBand(node);
        }

        private ChannelBand _BlueBand;
        public ChannelBand BlueBand
        {
            get { return _BlueBand; }
            set
            {
                // Detaches the old blue band before attaching the new one.
                if (_BlueBand != null)
                {
                    _BlueBand.ModelChanged -= OnChildModelChanged;
                }

                _BlueBand = value;
                OnPropertyChanged("BlueBand");

                if (_BlueBand != null)
                {
                    _BlueBand.ModelChanged += OnChildModelChanged;
                }
            }
        }
        private void AddBlueBandToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Skipped when the blue band is null.
            if (_BlueBand != null)
            {
                XmlElement e = doc.CreateElement(name, "");
                parent.AppendChild(e);
                _BlueBand.AddToDom(doc, e);
            }
        }
        private void CreateBlueBand(XmlNode node)
        {
            this.BlueBand = new ChannelBand(node);
        }
        #endregion
    }
}
