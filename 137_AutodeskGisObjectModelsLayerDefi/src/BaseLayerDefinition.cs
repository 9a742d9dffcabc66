using System;
using System.Xml;
using System.Globalization;
using System.Runtime;

using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.WatermarkDefinition;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// Common layer settings shared by concrete layer definitions: resource reference, opacity and
    /// watermarks.
    /// </summary>
    public abstract class BaseLayerDefinition : LayerDefinitionObject
    {

        #region Constructors

        /// <summary>
        /// Default .ctor
        /// </summary>
        public BaseLayerDefinition(): base ()
        {
        }

        /// <summary>
        /// Dom-based constructor
        /// </summary>
        public BaseLayerDefinition(XmlNode node) : base (node)
        {
            // Only these three names are handled here; derived constructors loop over the same
            // node again for their own elements.
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "ResourceId": CreateResourceId(child); break;
                    case "Opacity": CreateOpacity(child); break;
                    case "Watermarks": CreateWatermarks(child); break;
                }
            }
        }

        #endregion

        #region Model synchronization

        /// <summary>
        /// Update the XML DOM with the current values for this object 
        /// and all its children. 
        /// Note that it adds this object element as a child of the 
        /// passed-in element.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Derived classes add their elements around this call; these three come out in a fixed
            // order.
            AddResourceIdToDom(doc, node, "ResourceId");
            AddOpacityToDom(doc, node, "Opacity");
            AddWatermarksToDom(doc, node, "Watermarks");
        }

        #endregion

#region ResourceId Property

        /// <summary>
        /// ResourceId Property
        /// </summary>
        public string ResourceId
        {
            get
            {
                return _ResourceId;
            }

            set
            {
                _ResourceId = value;
                OnPropertyChanged("ResourceId");
            }
        }
        
        /// <summary>
        /// Add ResourceId Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddResourceIdToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_ResourceId_Required || _ResourceId != _ResourceId_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                // ResourceId is required, so an empty reference is still written.
                xe.InnerText = _ResourceId;

                parent.AppendChild(xe);
            }
        }
        private void CreateResourceId(XmlNode node)
        {
            ResourceId = node.InnerText;

        }

        private bool _ResourceId_Required = true;
        private string _ResourceId_Default = "";

        private string _ResourceId = "";
        #endregion

#region Opacity Property

        /// <summary>
        /// Opacity Property
        /// </summary>
        public double Opacity
        {
            get
            {
                return _Opacity;
            }

            set
            {
                _Opacity = value;
                OnPropertyChanged("Opacity");
            }
        }
        
        /// <summary>
        /// Add Opacity Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddOpacityToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_Opacity_Required || _Opacity != _Opacity_Default)
            {
                // Written only when the value differs from 1.0 under exact double comparison, so
                // 0.9999999 is written while 1.0 is left out.
                XmlElement xe = doc.CreateElement( name, "" );
                
                // Invariant culture keeps the decimal point as '.', for example 0.5 and never 0,5,
                // whatever the machine locale.
                xe.InnerText = _Opacity.ToString(NumberFormatInfo.InvariantInfo);

                parent.AppendChild(xe);
            }
        }
        private void CreateOpacity(XmlNode node)
        {
            // Parsing uses the same invariant format that the writer produced; non-numeric text
            // throws and aborts the whole constructor.
            Opacity = System.Double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);

        }

        private bool _Opacity_Required = false;
        private double _Opacity_Default = 1.0;

        private double _Opacity = 1.0;
        #endregion

#region Watermarks Property

        /// <summary>
        /// Watermarks Property
        /// </summary>
        public WatermarkDefinition.WatermarkInstanceCollection Watermarks
        {
            get
            {
                return _Watermarks;
            }

            // The collection is rewired like a child object, so changes inside the collection
            // notify this layer definition.
            set
            {
                // Unhook event handler from old child, if any
                if (_Watermarks != null)
                    _Watermarks.ModelChanged -= 
                         new EventHandler(OnChildModelChanged);
                _Watermarks = value;
                OnPropertyChanged("Watermarks");
                if (_Watermarks != null)
                    _Watermarks.ModelChanged +=
                         new EventHandler(OnChildModelChanged);
            }
        }
        
        /// <summary>
        /// Add Watermarks Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddWatermarksToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null collection writes no Watermarks element, which is different from writing an
            // empty one.
            if (_Watermarks != null)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                parent.AppendChild(xe);
                _Watermarks.AddToDom(doc, xe);
            }
        }
        private void CreateWatermarks(XmlNode node)
        {
                Watermarks = new WatermarkDefinition.WatermarkInstanceCollection(node);

        }

        private WatermarkDefinition.WatermarkInstanceCollection _Watermarks;
        #endregion
    }
}
