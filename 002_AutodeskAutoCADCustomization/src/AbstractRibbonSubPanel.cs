/*
 * Defines ribbon elements that hold a child item collection and two layout settings, resize
 * priority and top justification, plus a row-panel subclass that adds a resize style. CopyFrom
 * runs the base copy first. It then copies the settings through a private CopyProperties and
 * deep-copies each child by creating a fresh instance of the child's runtime type, which then
 * copies itself. Replace copies the settings but empties the child list. PostProcess and
 * GetMenuMacros pass down through the children. Every setter that really changes a value calls
 * UpdateRevision.
 */
using System;
using System.Xml.Serialization;
using System.Collections.ObjectModel;

namespace Autodesk.AutoCAD.Customization
{
    public abstract class AbstractRibbonSubPanel : RibbonItem, ICustomizationContainer
    {
        /// <summary>
        /// Passes null to the base like the public constructor does, and sets the same defaults.
        /// The two constructors must stay in step.
        /// </summary>
        internal AbstractRibbonSubPanel() : base(null)
        {
            mItems = new RibbonItemCollection(this);
            // The default of 100 lies inside the 0..1000 range that the ResizePriority setter
            // accepts.
            mResizePriority = 100;
            mTopJustify = true;
        }
        public AbstractRibbonSubPanel(RibbonItem ribbonItem) : base(ribbonItem)
        {
            mItems = new RibbonItemCollection(this);
            mResizePriority = 100;
            mTopJustify = true;
        }

        private RibbonItemCollection mItems;
        public RibbonItemCollection Items
        {
            get
            {
                return mItems;
            }
        }

        private int mResizePriority;
        public int ResizePriority
        {
            get
            {
                return mResizePriority;
            }
            set
            {
                // An equal value is a no-op. A value outside 0..1000 is dropped silently, with no
                // exception and no revision bump. For example, setting 1500 leaves the priority at
                // 100.
                if (value != mResizePriority)
                {
                    bool valid = ((value >= 0) && (value <= 1000));
                    if (valid)
                    {
                        mResizePriority = value;
                        UpdateRevision();
                    }
                }
            }
        }

        private bool mTopJustify;
        public bool TopJustify
        {
            get
            {
                return mTopJustify;
            }
            set
            {
                if (value != mTopJustify)
                {
                    mTopJustify = value;
                    UpdateRevision();
                }
            }
        }
        /// <summary>
        /// Exposes Items through ICustomizationContainer, so generic walkers such as
        /// RibbonPanelSource.FindItem can descend into a sub panel.
        /// </summary>
        public CustomizationCollection ContainerCollection
        {
            get
            {
                return Items;
            }
        }


        /// <summary>
        /// This is private, so RibbonRowPanel's own CopyProperties does not replace it; each class
        /// copies only its own fields. A source that is null or not a sub panel leaves everything
        /// unchanged. The values go through the setters, so the range check and revision bump still
        /// apply.
        /// </summary>
        private void CopyProperties(RibbonItem source)
        {
            AbstractRibbonSubPanel subPanel = source as AbstractRibbonSubPanel;
            if (subPanel == null)
            {
                return;
            }
            TopJustify = subPanel.TopJustify;
            ResizePriority = subPanel.ResizePriority;
        }

        public override void CopyFrom(RibbonItem source)
        {
            base.CopyFrom(source);
            AbstractRibbonSubPanel subPanel = source as AbstractRibbonSubPanel;
            if (subPanel == null)
            {
                return;
            }
            CopyProperties(source);

            // Activator.CreateInstance with true permits non-public constructors, so the internal
            // parameterless constructors are used. Each new child copies its own subtree through
            // CopyFrom, which gives a deep copy.
            foreach (RibbonItem ribbonItem in subPanel.Items)
            {
                RibbonItem newItem = (RibbonItem)Activator.CreateInstance(ribbonItem.GetType(), true);
                // The copy's Parent is set to this only when this element already has a parent.
                // Otherwise it keeps whatever its constructor gave it.
                if (Parent != null)
                {
                    newItem.Parent = this;
                }
                newItem.CopyFrom(ribbonItem);
                Items.Add(newItem);
            }
        }

        /// <summary>
        /// The settings are copied from the replacement, but the children are cleared rather than
        /// copied. Passing something that is not a RibbonItem makes the cast yield null, and
        /// CopyProperties ignores null.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            base.Replace(element);
            CopyProperties(element as RibbonItem);
            Items.Clear();
        }

        /// <summary>
        /// Base processing runs first. Then every child is processed with this element as its
        /// parent.
        /// </summary>
        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            Items.PostProcessCollection(this);
        }

        /// <summary>
        /// A null collection is ignored. Otherwise each child appends its own macros, so nested
        /// containers are collected recursively.
        /// </summary>
        internal override void GetMenuMacros(Collection<MenuMacro> menuMacros)
        {
            if (menuMacros == null)
            {
                return;
            }
            foreach (RibbonItem item in Items)
            {
                item.GetMenuMacros(menuMacros);
            }
        }

        /// <summary>
        /// ResizePriority is registered with a validator given as a full type-name string instead
        /// of a type reference.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            base.FillPropertyBag(bag);
            string sElementName = LocalAPIResources.GetString("NAME_Ribbon");
            string sUidDesc = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), sElementName);
            bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, sUidDesc, ElementID, true);
            bag.AddProperty(this, "ResizePriority", LocalAPIResources.GetString("PROP_Name_ResizePriority"), typeof(int), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_ResizePriority"), ResizePriority, string.Empty, PropertyConverters.NOCONVERTER, "Autodesk.AutoCAD.Customization.RibbonFoldPanelResizePriorityValidator");
            bag.AddProperty(this, "TopJustify", LocalAPIResources.GetString("PROP_Name_TopJustify"), typeof(bool), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_TopJustify"), TopJustify, "", PropertyConverters.LocalizedBooleanConverter);
        }
    }
    /// <summary>
    /// A sub panel that also carries a row resize style, which starts as None in both constructors.
    /// </summary>
    public class RibbonRowPanel : AbstractRibbonSubPanel
    {
        internal RibbonRowPanel() : base(null)
        {
            mResizeStyle = RibbonRowPanelResizeStyle.None;
        }

        public RibbonRowPanel(RibbonItem ribbonItem) : base(ribbonItem)
        {
            mResizeStyle = RibbonRowPanelResizeStyle.None;
        }

        private RibbonRowPanelResizeStyle mResizeStyle;
        public RibbonRowPanelResizeStyle ResizeStyle
        {
            get { return mResizeStyle; }
            set
            {
                if (value != mResizeStyle)
                {
                    mResizeStyle = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Copies only ResizeStyle. The sub-panel settings and children are handled by the base
        /// CopyFrom and Replace, which call the base class's own private CopyProperties.
        /// </summary>
        private void CopyProperties(RibbonItem source)
        {
            RibbonRowPanel ribbonRowPanel = source as RibbonRowPanel;
            if (ribbonRowPanel == null)
            {
                return;
            }
            ResizeStyle = ribbonRowPanel.ResizeStyle;
        }

        /// <summary>
        /// Order: base copy (common data, sub-panel settings, deep-copied children), then
        /// ResizeStyle.
        /// </summary>
        public override void CopyFrom(RibbonItem source)
        {
            base.CopyFrom(source);
            CopyProperties(source);
        }

        /// <summary>
        /// The base Replace copies the sub-panel settings and clears the children before
        /// ResizeStyle is taken from the replacement.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            base.Replace(element);
            CopyProperties(element as RibbonItem);
        }

        /// <summary>
        /// Adds ResizeStyle after the ElementID, ResizePriority and TopJustify entries that the
        /// base adds.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            base.FillPropertyBag(bag);
            bag.AddProperty(this, "ResizeStyle", LocalAPIResources.GetString("PROP_Name_ResizeStyle"), typeof(RibbonRowPanelResizeStyle), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_RowPanel_ResizeStyle"), ResizeStyle, "", PropertyConverters.RibbonRowPanelResizeStyleConverter);
        }
    }
}
