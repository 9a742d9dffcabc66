using System;
using System.Xml;
using System.Runtime;

using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// Area symbolization that carries an optional Fill and an optional Stroke, each written as a
    /// nested element only when set.
    /// </summary>
    public class AreaSymbolizationFill : AreaSymbolization
                                        ,IModelObject
    {
        #region Constructors

        /// <summary>
        /// Default .ctor
        /// </summary>
        public AreaSymbolizationFill(): base ()
        {
        }

        /// <summary>
        /// Dom-based constructor
        /// </summary>
        public AreaSymbolizationFill(XmlNode node) : base (node)
        {
            // Runs after the base constructor has read its own elements from the same node; only
            // Fill, Stroke and ExtendedData1 are handled here, and a repeated element replaces the
            // earlier child.
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "Fill": CreateFill(child); break;
                    case "Stroke": CreateStroke(child); break;
                    case "ExtendedData1": CreateExtendedData1(child); break;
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
            // The base elements are written first, then Fill, Stroke and ExtendedData1, in that
            // order.
            base.AddToDom(doc, node);
            
            AddFillToDom(doc, node, "Fill");
            AddStrokeToDom(doc, node, "Stroke");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// The clone is rebuilt from XML, so Fill and Stroke are new instances and not shared
        /// references.
        /// </summary>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement xe = doc.CreateElement("AreaSymbolizationFill", "");
            doc.AppendChild(xe);
            AddToDom(doc, xe);
            return new AreaSymbolizationFill(xe);
        }

#endregion

#region Fill Property

        /// <summary>
        /// Fill Property
        /// </summary>
        public Fill Fill
        {
            get
            {
                return _Fill;
            }

            // The handler moves from the old Fill to the new one so that edits inside the current
            // Fill surface as changes on this object.
            set
            {
                // Unhook event handler from old child, if any
                if (_Fill != null)
                    _Fill.ModelChanged -= 
                         new EventHandler(OnChildModelChanged);
                _Fill = value;
                OnPropertyChanged("Fill");
                if (_Fill != null)
                    _Fill.ModelChanged +=
                         new EventHandler(OnChildModelChanged);
            }
        }
        
        /// <summary>
        /// Add Fill Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddFillToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null Fill produces no Fill element, and reading that XML back leaves Fill null.
            if (_Fill != null)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                parent.AppendChild(xe);
                _Fill.AddToDom(doc, xe);
            }
        }
        private void CreateFill(XmlNode node)
        {
            Fill = new Fill(node);

        }

        private Fill _Fill;
        #endregion

#region Stroke Property

        /// <summary>
        /// Stroke Property
        /// </summary>
        public Stroke Stroke
        {
            get
            {
                return _Stroke;
            }

            // The same unhook and rehook rule applies, so a detached Stroke stops notifying this
            // object.
            set
            {
                // Unhook event handler from old child, if any
                if (_Stroke != null)
                    _Stroke.ModelChanged -= 
                         new EventHandler(OnChildModelChanged);
                _Stroke = value;
                OnPropertyChanged("Stroke");
                if (_Stroke != null)
                    _Stroke.ModelChanged +=
                         new EventHandler(OnChildModelChanged);
            }
        }
        
        /// <summary>
        /// Add Stroke Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddStrokeToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Stroke != null)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                parent.AppendChild(xe);
                _Stroke.AddToDom(doc, xe);
            }
        }
        private void CreateStroke(XmlNode node)
        {
            Stroke = new Stroke(node);

        }

        private Stroke _Stroke;
        #endregion

#region ExtendedData1 Property

        /// <summary>
        /// ExtendedData1 Property
        /// </summary>
        public string ExtendedData1
        {
            get
            {
                return _ExtendedData1;
            }

            set
            {
                _ExtendedData1 = value;
                OnPropertyChanged("ExtendedData1");
            }
        }
        
        /// <summary>
        /// Add ExtendedData1 Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                // Written as raw markup; an empty string means the element is omitted.
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerXml = _ExtendedData1;

                parent.AppendChild(xe);
            }
        }
        private void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;

        }

        private bool _ExtendedData1_Required = false;
        private string _ExtendedData1 = "";
        #endregion
    }
}
