/*
 * Represents a row of ribbon items kept in a RibbonRowPanelItemCollection, with an internal flag
 * telling whether the row sits in a slideout panel. CopyFrom deep-copies the flag and every child
 * by its runtime type. Replace copies the flag and empties the row. PostProcess handles the row
 * panels in the row before the whole collection. GetMenuMacros collects the macros of all
 * children.
 */
using System;
using System.Xml.Serialization;
using System.Collections.ObjectModel;

namespace Autodesk.AutoCAD.Customization
{
    public class RibbonRow : RibbonItem, ICustomizationContainer
    {
        /// <summary>
        /// This public parameterless constructor is marked obsolete. It sets up the same state as
        /// the RibbonItem constructor, with a null parent.
        /// </summary>
        [Obsolete("This constructor is for internal use only and may not be available in a later release.")]
        public RibbonRow() : base(null)
        {
            mItems = new RibbonRowPanelItemCollection(this);
            mbIsInSlideoutPanel = false;
        }

        public RibbonRow(RibbonItem ribbonItem) : base(ribbonItem)
        {
            mItems = new RibbonRowPanelItemCollection(this);
            mbIsInSlideoutPanel = false;
        }

        private RibbonItemCollection mItems;
        public RibbonItemCollection Items
        {
            get
            {
                return mItems;
            }
        }
        public CustomizationCollection ContainerCollection
        {
            get
            {
                return Items;
            }
        }

        /// <summary>
        /// Starts false in both constructors and is copied by CopyProperties. It is not serialized
        /// through any attribute shown here.
        /// </summary>
        bool mbIsInSlideoutPanel;
        internal bool IsInSlideoutPanel
        {
            get
            {
                return mbIsInSlideoutPanel;
            }
            set
            {
                mbIsInSlideoutPanel = value;
            }
        }

        private void CopyProperties(RibbonItem source)
        {
            RibbonRow row = source as RibbonRow;
            if (row == null)
            {
                return;
            }
            IsInSlideoutPanel = row.IsInSlideoutPanel;
        }

        public override void CopyFrom(RibbonItem source)
        {
            base.CopyFrom(source);
            RibbonRow row = source as RibbonRow;
            if (row == null)
            {
                return;
            }
            CopyProperties(source);
            // Each child is recreated from its runtime type through a possibly non-public
            // parameterless constructor, then copies its own subtree.
            foreach (RibbonItem ribbonItem in row.Items)
            {
                RibbonItem newItem = (RibbonItem)Activator.CreateInstance(ribbonItem.GetType(), true);
                if (Parent != null)
                {
                    newItem.Parent = this;
                }
                newItem.CopyFrom(ribbonItem);
                Items.Add(newItem);
            }
        }

        /// <summary>
        /// A wrong type throws InvalidCastException only after base.Replace has run. The children
        /// are cleared, not copied.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            base.Replace(element);
            RibbonRow row = element as RibbonRow;
            if (row == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            CopyProperties(row);
            Items.Clear();
        }

        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            //since RibbonRowPanels may contain RibbonMenuRows,  
            //the RibbonRowPanels need to be processed first.
            System.Collections.ArrayList panelAndOtherCol = new System.Collections.ArrayList();
            // Only items that are RibbonRowPanel instances go into the first pass. Every other
            // item is reached only through PostProcessCollection below.
            foreach (RibbonItem item in Items)
            {
                if ((item as RibbonRowPanel) != null)
                {
                    panelAndOtherCol.Add(item);
                }
            }
            foreach (RibbonItem item in panelAndOtherCol)
            {
                item.PostProcess(this);
            }

            Items.PostProcessCollection(this);
        }

        /// <summary>
        /// A null collection is ignored. Otherwise the children append their macros in order.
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
    }
}
