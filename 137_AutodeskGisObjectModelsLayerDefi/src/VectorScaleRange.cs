/*
 * Most derived scale range, adding elevation settings and an ExtendedData1 markup fragment to the
 * bounds and styles of VecScaleRange. Construction runs three passes over the same child list, one
 * per class level, each reading only the names it knows. Writing follows the same chain: bounds,
 * then styles, then ElevationSettings when set, then ExtendedData1 when not empty.
 * VectorScaleRangeCollection is a plain observable list of these ranges.
 */
using System;
using System.Xml;
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class VectorScaleRange : VecScaleRange
    {
        public VectorScaleRange() { }

        public VectorScaleRange(XmlNode node) : base(node) 
        {
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch(child.Name)
                {
                    case "ElevationSettings":
                        CreateElevationSettings(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);
            AddElevationSettingsToDom(doc, node, "ElevationSettings");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Clone uses the VectorScaleRange element name and constructor, so all three levels are
        /// rebuilt from the serialized copy.
        /// </summary>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("VectorScaleRange", "");
            doc.AppendChild(node);
            this.AddToDom(doc, node);
            return new VectorScaleRange(node);
        }

        private ElevationSettings _ElevationSettings;
        public ElevationSettings ElevationSettings
        {
            get { return _ElevationSettings; }
            // Rewires ModelChanged from the old ElevationSettings to the new one, so only the
            // current child reports edits to OnChildModelChanged; assigning null just detaches.
            set 
            {
                if (_ElevationSettings != null) 
                    _ElevationSettings.ModelChanged -= new EventHandler(OnChildModelChanged);
                _ElevationSettings = value; 
                OnPropertyChanged("ElevationSettings"); 
                if (_ElevationSettings != null) 
                    _ElevationSettings.ModelChanged += new EventHandler(OnChildModelChanged);
            }
        }

        /// <summary>
        /// A null ElevationSettings writes nothing. Otherwise its empty wrapper is appended before
        /// the child writes its own members.
        /// </summary>
        private void AddElevationSettingsToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ElevationSettings != null)
            {
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                _ElevationSettings.AddToDom(doc, node);
            }
        }

        /// <summary>
        /// A second ElevationSettings element replaces the first through the setter, which also
        /// unhooks the earlier instance.
        /// </summary>
        private void CreateElevationSettings(XmlNode node)
        {
            this.ElevationSettings = new ElevationSettings(node);
        }
        private string _ExtendedData1_Default = "";

        private string _ExtendedData1 = "";
        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        /// <summary>
        /// The fragment goes in through InnerXml, so it must be well-formed content; an empty
        /// string writes no element.
        /// </summary>
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ExtendedData1_Required ||
                _ExtendedData1 != _ExtendedData1_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            this.ExtendedData1 = node.InnerXml;
        }
        private bool _ExtendedData1_Required = false;
    }

    public class VectorScaleRangeCollection : ObservableCollection<VectorScaleRange>
    {
    }
}
