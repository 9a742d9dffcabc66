using System;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
/// <summary>
/// Panel Sets are grouped into Control Parts that are in
/// turn grouped into Dashboards. Panels are grouped into Panel Sets.
/// </summary>
/// 
/// <name>AcCui PanelSet</name>
/// <namespace>Autodesk.AutoCAD.Customization</namespace>
///
/// <library>acmgdinternal.lib</library>
    public class PanelSet : CustomizationElement, ICustomizationContainer
	{	
        private PanelCollection _panels;

        #region Constructors
        internal PanelSet()
           :base(null)
        {
            // Parameterless constructor used when the set is created without a parent; the Panel
            // collection must exist before Panels are added to it.
            _panels = new PanelCollection(this);
        }

        /// <summary>
        /// Panel Set Setter
        /// </summary>
        internal PanelSet(MenuGroup parent)
            : base(parent)
        {
            _panels = new PanelCollection(this);
            // The set adds itself to the menu group, so callers need not add it again.
            parent.PanelSets.Add(this);
        }

        /// <summary>
        /// Panel Set Setter
        /// </summary>
        internal PanelSet(MenuGroup parent, PanelSet source, int index)
            : base(parent)
        {
            _panels = new PanelCollection(this);
            // base the elementID first time 
            if (!Util.IsEqualNoCase(ElementID, source.ElementID))
            {
                ElementID = source.ElementID;
            }
            // Out-of-range indexes, including -1, append the set at the end of the menu group's
            // list.
            if (index > -1 && index < parent.PanelSets.Count)
            {
                parent.PanelSets.Insert(index, this);
            }
            else
            {
                parent.PanelSets.Add(this);
            }
        }
        #endregion
        #region Other Public Methods

        /// <summary>
        /// Gets the Panels of this Panel Set.
        /// </summary>
        public PanelCollection Panels
        {
            get
            {
                return _panels;
            }
        }

        /// <summary>
        /// A change marks only the menu group's dashboard panel sets as modified, and only when the
        /// parent is a MenuGroup.
        /// </summary>
        public override void SetIsModified()
        {
            if (Parent != null
                && Parent is Autodesk.AutoCAD.Customization.MenuGroup)
            {
                ((MenuGroup)Parent).SetModifiedItems
                    ((MenuGroup.ItemsCollection.DashboardPanelSets));
            }
        }

        public CustomizationCollection ContainerCollection
        {
            get
            {
                return Panels;
            }
        }

        internal override string GetUIDPrefix()
        {
            return "PST" + UserPrefix();
        }

        /// <summary>
        /// This function performs the second stage of the two-stage panel
        /// resolution process. 
        /// 
        /// The first stage parsed the file and built up a list of unresolved
        /// references. This stage
        /// goes through those references and completes the resolution.
        /// </summary>
        /// 
        internal override void PostProcess(ElementBase mg)
        {
            base.PostProcess(mg);
            
            // Each Panel is resolved with this set as its parent, once this set has finished its
            // own base processing.
            foreach (CustomizationElement item in Panels)
            {
                item.PostProcess(this);
            }
        }

        #endregion
    }
}
