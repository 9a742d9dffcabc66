/*
 * Represents one panel slot on a ribbon tab. It stores the referenced panel's ID and the resize
 * style for that panel. CopyFrom and Replace copy both fields through CopyProperties, and Replace
 * rejects a replacement of the wrong type.
 */
using System.Xml.Serialization;
using System;

namespace Autodesk.AutoCAD.Customization
{
    public class RibbonPanelSourceReference : RibbonItem
    {
        internal RibbonPanelSourceReference() : base(null)
        {
        }

        public RibbonPanelSourceReference(RibbonTabSource tabSource) : base(tabSource)
        {
        }

        /// <summary>
        /// Holds a panel's ElementID. RibbonTabSource.CopyFrom looks panels up by this value and
        /// RibbonTabSource.Find matches it ordinally.
        /// </summary>
        private string msPanelId;
        public string PanelId
        {
            get
            {
                return msPanelId;
            }
            set
            {
                if (value != msPanelId)
                {
                    msPanelId = value;
                    UpdateRevision();
                }
            }
        }

        private RibbonPanelResizeStyle mResizeStyle;
        public RibbonPanelResizeStyle ResizeStyle
        {
            get { return mResizeStyle; }
            set
            {
                if (value != ResizeStyle)
                {
                    mResizeStyle = value;
                    UpdateRevision();
                }
            }
        }


        /// <summary>
        /// The base FillPropertyBag is not called, so ResizeStyle is the only property this element
        /// shows.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            bag.AddProperty(this, "ResizeStyle", 
                LocalAPIResources.GetString("PROP_Name_ResizeStyle"), typeof(RibbonPanelResizeStyle), 
                Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_ResizeStyle"), ResizeStyle,
                "", PropertyConverters.RibbonPanelResizeStyleConverter);
        }


        private void CopyProperties(RibbonItem source)
        {
            RibbonPanelSourceReference panelReference = source as RibbonPanelSourceReference;
            if (panelReference == null)
            {
                return;
            }
            PanelId = panelReference.PanelId;
            ResizeStyle = panelReference.ResizeStyle;
        }

        public override void CopyFrom(RibbonItem source)
        {
            base.CopyFrom(source);
            CopyProperties(source);
        }

        /// <summary>
        /// base.Replace runs before the type check, so a wrong type throws after the base part has
        /// been replaced.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            base.Replace(element);
            RibbonPanelSourceReference panelReference = element as RibbonPanelSourceReference;
            if (panelReference == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            CopyProperties(panelReference);
        }
    }
}
