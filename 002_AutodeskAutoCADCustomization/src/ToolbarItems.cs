/*
 * Models the items placed on a toolbar or tool panel: a flyout that opens another toolbar or tool
 * panel by alias, a built-in control, and a button that runs a menu macro by UID. It also models
 * the reference from a Panel to a tool panel. Constructors given a Toolbar insert the item into
 * the parent's ToolbarItems at the index, or append it, and then raise the parent's Modified
 * event; parameterless constructors leave the item unattached for the file reader. Most setters
 * compare old and new values and call UpdateRevision only on a change, while the Serialized
 * properties write fields without doing so. After reading, PostProcess registers names, macro
 * references and UIDs with the section, and FillPropertyBag feeds the editor's property grid.
 */
using System;
using System.Xml.Serialization;
using System.Windows;
using System.Xml;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A toolbar item that opens the toolbar or tool panel named by ToolbarReference, which may
    /// carry a menu-group prefix before the first dot; the prefix is dropped whenever it names the
    /// group the flyout lives in.
    /// </summary>
    [System.Xml.Serialization.XmlType]
    [System.Xml.Serialization.XmlRoot(IsNullable = false)]
    public class ToolbarFlyout : ToolbarItemBase
    {
        #region " Constructors/Destructors"

        /// <summary>
        /// Used by the reader: with no parent the base gives neither a UID nor a revision, so both
        /// come from the file and PostProcess.
        /// </summary>
        internal ToolbarFlyout()
            : base(null)
        {
            m_bIsCircularReference = false;
        }

        /// <summary>
        /// An index from 0 to Count-1 inserts before the item at that position; any other index,
        /// such as -1 or Count, appends. With three items, index 1 makes the flyout the second item
        /// and index 5 makes it the fourth.
        /// </summary>
        public ToolbarFlyout(Toolbar parent, int index)
            : base(parent)
        {
            m_bIsCircularReference = false;
            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            // Modified is raised only after insertion, so handlers already find the new item in
            // ToolbarItems; FireModifiedEvent also marks the toolbar modified.
            parent.FireModifiedEvent();
        }

        public ToolbarFlyout(string name, string description, string menuGroup,
            string searchAlias, Toolbar parent, int index)
            : base(parent)
        {
            m_bIsCircularReference = false;
            FlyoutName = name;
            Description = description;
            UseOwnIcon = false;
            // This builds a qualified reference such as "QUADATOR" + "." + "TB_Draw". Because the base
            // constructor has already set the parent, the setter unqualifies it when the group is
            // the parent's own.
            ToolbarReference = menuGroup + "." + searchAlias;
            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        /// <summary>
        /// Builds a flyout from known values, keeping the given UID, images and own-icon flag.
        /// </summary>
        public ToolbarFlyout(string name, string uid, string refToolbar, 
            string smlImage, string lgImage, bool bToolbarOwnIcon, Toolbar parent, int index)
            : base(parent)
        {
            m_bIsCircularReference = false;
            // The base constructor has already issued a UID. This replaces it with the given one,
            // which enters the section's table only when no other element holds it, while the
            // issued entry stays.
            ElementID = uid;
            FlyoutName = name;
            ToolbarReference = refToolbar;
            SmallImage = smlImage;
            LargeImage = lgImage;
            UseOwnIcon = bToolbarOwnIcon;
            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        /// <summary>
        /// Copies another flyout into this toolbar. When the flyout points into its own file's menu
        /// group, the target toolbar or tool panel is cloned along with it.
        /// </summary>
        public ToolbarFlyout(ToolbarFlyout flyIn, Toolbar parent, int index)
            : base(parent)
        {
            // A null source leaves an empty flyout that is placed in no toolbar and raises no
            // event.
            if (flyIn == null)
                return;
            m_bIsCircularReference = false;
            // The copy takes the source's UID. If this section's table already holds that UID, the
            // table keeps its current holder.
            ElementID= flyIn.ElementID;
            // A bare alias in the source meant the source's own group, but here it is read against
            // this toolbar's group, which is why the target may need cloning below.
            ToolbarReference= flyIn.ToolbarReference;
            FlyoutName= flyIn.FlyoutName;
            Description= flyIn.Description;
            UseOwnIcon = flyIn.UseOwnIcon;
            SmallImage= flyIn.SmallImage;
            LargeImage= flyIn.LargeImage;
            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
            // Without host services, no file counts as the enterprise file, so cloning is not
            // blocked for that reason.
            bool bEnterpriseCuiLoader = false;
            if (CustomizationSection.HostServices != null)
            {
                bEnterpriseCuiLoader = (flyIn.CustomizationSection == CustomizationSection.HostServices.EnterpriseCUIFile());
            }
            // Cloning needs all three conditions: the flyout's group (its prefix, or the source
            // toolbar's group when unqualified) equals the source file's menu group, the source is
            // not the enterprise file, and the flyout is not marked circular. A reference
            // "OTHER.TB_X" in a file whose group is ACAD is left alone.
            if (Util.IsEqualNoCase(flyIn.MenuGroup, flyIn.CustomizationSection.MenuGroupName) && !bEnterpriseCuiLoader && !flyIn.IsCircular)
            {
                // The source side of the lookup is chosen by whether the source flyout sits on a
                // tool panel; the destination side by whether the new parent does.
                CloneAttachedToolbar(
                    flyIn,
                    flyIn.Parent.IsToolPanel,
                    parent.IsToolPanel
                    );
            }
        }

        /// <summary>
        /// Copies the flyout's target into this flyout's menu group unless a container is already
        /// there under any alias of the source. The target is looked up among toolbars when the
        /// source flyout is on a toolbar and among tool panels otherwise. It is cloned into
        /// Toolbars when the new parent is a toolbar and into ToolPanels when it is a tool panel. A
        /// target missing from the source group clones nothing.
        /// </summary>
        private void CloneAttachedToolbar(ToolbarFlyout flyIn, bool fromToolPanelOrToolbar, bool toToolPanelOrToolbar)
        {
            if (!fromToolPanelOrToolbar)
            {
                // The lookup uses the alias without its group prefix, so "QUADATOR.TB_Draw" is looked
                // up as "TB_Draw" in the source file's menu group.
                Toolbar sourceToolbarInMenuGroup = flyIn.CustomizationSection.MenuGroup.Toolbars.FindToolbarWithAlias(flyIn.UnqualifiedAlias);
                if (sourceToolbarInMenuGroup != null)
                {
                    if (!toToolPanelOrToolbar)
                    {
                        // Any one alias of the source found among this group's toolbars counts as
                        // present, and the search stops there. A source with no aliases is never
                        // matched and is cloned. A copy inside the source's own file finds the
                        // source itself and clones nothing.
                        Toolbar exist = null;
                        if (sourceToolbarInMenuGroup.Aliases.Count > 0)
                        {
                            foreach (string alias in sourceToolbarInMenuGroup.Aliases)
                            {
                                exist = CustomizationSection.MenuGroup.Toolbars.FindToolbarWithAlias(alias);
                                if (exist != null)
                                {
                                    break;
                                }
                            }
                        }
                        if (exist == null)
                        {
                            // Toolbar clones pass Rename by reference; tool-panel clones below
                            // pass Check.
                            ContainerCloneAction cloneAction = ContainerCloneAction.Rename;
                            Toolbar toolbar = this.Parent.Parent.Toolbars.Clone(sourceToolbarInMenuGroup, null, ref cloneAction);
                        }
                    }
                    else
                    {
                        // The same existence check, made against this group's tool panels because
                        // the clone will be a tool panel.
                        ToolPanel exist = null;
                        if (sourceToolbarInMenuGroup.Aliases.Count > 0)
                        {
                            foreach (string alias in sourceToolbarInMenuGroup.Aliases)
                            {
                                exist = CustomizationSection.MenuGroup.ToolPanels.FindToolPanelWithAlias(alias);
                                if (exist != null)
                                {
                                    break;
                                }
                            }
                        }
                        if (exist == null)
                        {
                            ContainerCloneAction cloneAction = ContainerCloneAction.Check;
                            ToolPanel toolPanel = this.Parent.Parent.ToolPanels.Clone(sourceToolbarInMenuGroup, null, ref cloneAction);
                        }
                    }
                }
            }
            else
            {
                // A flyout on a tool panel targets a tool panel, so the target is looked up among
                // the source group's tool panels by the unqualified alias.
                ToolPanel sourceToolPanelInMenuGroup = flyIn.CustomizationSection.MenuGroup.ToolPanels.FindToolPanelWithAlias(flyIn.UnqualifiedAlias);
                if (sourceToolPanelInMenuGroup != null)
                {
                    if (!toToolPanelOrToolbar)
                    {
                        // A tool-panel target placed on a toolbar is cloned into Toolbars, again
                        // unless one of its aliases already names a toolbar here.
                        Toolbar exist = null;
                        if (sourceToolPanelInMenuGroup.Aliases.Count > 0)
                        {
                            foreach (string alias in sourceToolPanelInMenuGroup.Aliases)
                            {
                                exist = CustomizationSection.MenuGroup.Toolbars.FindToolbarWithAlias(alias);
                                if (exist != null)
                                {
                                    break;
                                }
                            }
                        }
                        if (exist == null)
                        {
                            ContainerCloneAction cloneAction = ContainerCloneAction.Rename;
                            Toolbar toolbar = this.Parent.Parent.Toolbars.Clone(sourceToolPanelInMenuGroup, null, ref cloneAction);
                        }
                    }
                    else
                    {
                        // Both sides are tool panels, so the existence check and the clone both
                        // use ToolPanels.
                        ToolPanel exist = null;
                        if (sourceToolPanelInMenuGroup.Aliases.Count > 0)
                        {
                            foreach (string alias in sourceToolPanelInMenuGroup.Aliases)
                            {
                                exist = CustomizationSection.MenuGroup.ToolPanels.FindToolPanelWithAlias(alias);
                                if (exist != null)
                                {
                                    break;
                                }
                            }
                        }
                        if (exist == null)
                        {
                            ContainerCloneAction cloneAction = ContainerCloneAction.Check;
                            ToolPanel toolPanel = this.Parent.Parent.ToolPanels.Clone(sourceToolPanelInMenuGroup, null, ref cloneAction);
                        }
                    }
                }
            }
        }

        #endregion

        #region " Public properties "

        /// <summary>
        /// The displayed flyout name, kept as an XlateString.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string FlyoutName
        {
            get
            {
                return XlateString.ToString(m_flyoutName);
            }
            set
            {
                // Comparing the text first means an unchanged name neither replaces the
                // XlateString nor touches the revision.
                if (FlyoutName != value)
                {
                    m_flyoutName = XlateString.Assign(this, m_flyoutName, value);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Raw access for reading and writing the file; it bypasses UpdateRevision, so a loaded
        /// name does not count as a change.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("FlyoutName")]
        internal XlateString SerializedFlyoutName
        {
            get
            {
                return m_flyoutName;
            }
            set
            {
                m_flyoutName = value;
            }
        }

        [System.Xml.Serialization.XmlIgnore()]
        public string Description
        {
            get
            {
                return XlateString.ToString(m_description);
            }
            set
            {
                if (Description != value)
                {
                    m_description = XlateString.Assign(this, m_description, value);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// PostProcess also writes a migrated help string through this, so filling it in leaves the
        /// revision alone.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("Description")]
        internal XlateString SerializedDescription
        {
            get
            {
                return m_description;
            }
            set
            {
                m_description = value;
            }
        }

        /// <summary>
        /// A change bumps the revision and then raises ImageUpdated with the old and new image
        /// names.
        /// </summary>
        public string SmallImage
        {
            get
            {
                return m_smallImage;
            }
            set
            {
                if (m_smallImage != value)
                {
                    string oldImage = m_smallImage;
                    m_smallImage = value;
                    UpdateRevision();
                    FireImageUpdated(oldImage, value);
                }
            }
        }

        /// <summary>
        /// Follows the same pattern as SmallImage. Both sizes share one event, whose arguments
        /// carry only the old and new names.
        /// </summary>
        public string LargeImage
        {
            get
            {
                return m_largeImage;
            }
            set
            {
                if (m_largeImage != value)
                {
                    string oldImage = m_largeImage;
                    m_largeImage = value;
                    UpdateRevision();
                    FireImageUpdated(oldImage, value);
                }
            }
        }

        public event ImageUpdatedEventHandler ImageUpdated;
        /// <summary>
        /// Calls the subscribers only when at least one is attached; unchanged images never reach
        /// here.
        /// </summary>
        private void FireImageUpdated(string oldImage, string newImage)
        {
            if (ImageUpdated != null)
            {
                ImageUpdated(this, new ImageUpdatedEventArgs(oldImage, newImage));
            }
        }

        /// <summary>
        /// Serialized as an attribute; only an actual change bumps the revision.
        /// </summary>
        [XmlAttribute()]
        public bool UseOwnIcon
        {
            get
            {
                return m_bUseOwnIcon;
            }

            set
            {
                if (m_bUseOwnIcon != value)
                {
                    m_bUseOwnIcon = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Changing it bumps no revision. Constructors start it at false, and a flyout copied from
        /// one marked circular does not bring its target along.
        /// </summary>
        public bool IsCircular
        {
            get
            {
                return m_bIsCircularReference;
            }
            set
            {
                m_bIsCircularReference = value;
            }
        }

        /// <summary>
        /// The setter stores the value and strips the prefix when it names the parent's group. It
        /// bumps the revision only if the stored result differs: in group ACAD with "TB_Draw"
        /// stored, setting "ACAD.TB_Draw" stores "TB_Draw" again and changes nothing.
        /// </summary>
        [XmlAttribute()]
        public string ToolbarReference
        {
            get
            {
                return m_pTargetAlias;
            }

            set
            {
                string oldValue = m_pTargetAlias;
                m_pTargetAlias = value;
                // Without a parent, as while reading, the value is stored as given; PostProcess
                // unqualifies it later.
                if (Parent != null)
                {
                    UnqualifyTarget();
                }
                if (oldValue != m_pTargetAlias)
                {
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// A plain value; setting it neither marks the flyout modified nor bumps the revision.
        /// </summary>
        public string Loader
        {
            get { return _loader; }
            set { _loader = value; }

        }

        /// <summary>
        /// Needs a parent, because Parent.Parent is the menu group owning the toolbar. Prefixes of
        /// other groups are kept, so "OTHER.TB_X" stays qualified.
        /// </summary>
        private void UnqualifyTarget()
        {
            MenuGroup mnugr = Parent.Parent;
            // This is a case-insensitive comparison against the prefix, which the MenuGroup
            // getter uppercases. The prefix is therefore stripped whenever it names the group.
            if (Util.IsEqualNoCase(mnugr.Name, this.MenuGroup))
            {
                m_pTargetAlias = UnqualifiedAlias;
            }
        }

        /// <summary>
        /// Derived from ToolbarReference, not stored. The getter uppercases the text before the
        /// first dot, so "acad.TB_Draw" gives "ACAD"; with no dot it returns the owning group's
        /// name as is. The setter adds or replaces the prefix through ToolbarReference, so naming
        /// the parent's own group strips it again.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string MenuGroup
        {
            get
            {
                // parse out menugroup from alias
                int i = ToolbarReference.IndexOf(".");
                if (i != -1)
                {
                    return ToolbarReference.Substring(0, i).ToUpper();
                }
                MenuGroup mnugr = Parent.Parent;
                return mnugr.Name;
            }
            set
            {
                // parse out menugroup from alias
                int i = ToolbarReference.IndexOf(".");
                if (i != -1)
                {
                    // Only the first dot separates the group: "A.B.C" set to group X becomes
                    // "X.B.C".
                    ToolbarReference = value + "." + ToolbarReference.Substring(i + 1);
                    return;
                }
                ToolbarReference = value + "." + ToolbarReference;
            }
        }

        /// <summary>
        /// Everything after the first dot, or the whole reference when there is no dot: "A.B.C"
        /// gives "B.C".
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string UnqualifiedAlias
        {
            get
            {
                // parse out menugroup from alias
                int i = ToolbarReference.IndexOf(".");
                if (i != -1)
                {
                    return ToolbarReference.Substring(i + 1);
                }
                return ToolbarReference;
            }
        }

        #endregion

        #region " CustomizationElement Members "

        /// <summary>
        /// Copies another flyout through the public setters, so each real change bumps the
        /// revision. MenuGroup is set before ToolbarReference, which then overwrites the whole
        /// reference, so the result is the source's reference unqualified against this parent.
        /// Other element kinds throw InvalidCastException.
        /// </summary>
        public override void Replace(CustomizationElement item)
        {
            ToolbarFlyout ms = item as ToolbarFlyout;
            if (ms == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            FlyoutName = ms.FlyoutName;
            MenuGroup = ms.MenuGroup;
            Description = ms.Description;
            LargeImage = ms.LargeImage;
            SmallImage = ms.SmallImage;
            ToolbarReference = ms.ToolbarReference;
            UseOwnIcon = ms.UseOwnIcon;

            // The UID is assigned only when it differs ignoring case. The ElementID setter
            // compares exactly, so a difference in case alone is kept as is.
            if (!Util.IsEqualNoCase(ElementID, ms.ElementID))
            {
                ElementID = ms.ElementID;
            }
        }

        /// <summary>
        /// The parent must be a ToolPanel or a Toolbar; anything else makes the cast to Toolbar
        /// throw.
        /// </summary>
        internal override void PostProcess(ElementBase tb)
        {
            if (tb is ToolPanel)
            {
                base.PostProcess((ToolPanel)tb);
            }
            else
            {
                base.PostProcess((Toolbar)tb);
            }

            // During help-string migration, an empty description is filled from the help string
            // recorded under the flyout's UID. A flyout without a UID, or one with a description,
            // keeps what it has.
            CustWrap cuiw = GetCUI();
            if (cuiw.IsMigratingHelpStrings() && ElementID != null)
            {
                if (Description == null || Description.Length == 0)
                {
                    XlateString mhs = cuiw.LookupMigratedHelpString(ElementID);
                    if (mhs != null)
                    {
                        SerializedDescription = mhs;
                    }
                }
            }

            // A non-empty name's XlateString is passed to the section's UID table for
            // post-processing.
            if (!Util.IsEmpty(FlyoutName))
            {
                this.CustomizationSection.UIDTable.PostProcessXlateString(m_flyoutName);
            }

            // The reader stores the reference while Parent is null, when the setter skips this
            // step, so it is applied to the loaded value here.
            UnqualifyTarget();
        }

        /// <summary>
        /// Flyout UIDs start with "TBF", followed by "U" outside the build environment, giving
        /// "TBFU" for user content.
        /// </summary>
        internal override string GetUIDPrefix()
        {
            return "TBF" + UserPrefix();
        }

        /// <summary>
        /// Adds the name, description, both images (editor and validator named by type name) and
        /// UseOwnIcon to the grid.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            bag.AddProperty(this, "FlyoutName",
                LocalAPIResources.GetString("PROP_Name_Name"),
                typeof(string),
                Util.PROP_CAT_General,
                LocalAPIResources.GetString("PROP_DESC_Toolbar_Name"),
                FlyoutName
                );

            string name = LocalAPIResources.GetString("NAME_ToolbarFlyout");
            string desc = string.Format(
                LocalAPIResources.GetString("PROP_DESC_Description"),
                name
                );
            bag.AddProperty(this, "Description",
                LocalAPIResources.GetString("PROP_Name_Description"),
                typeof(string),
                Util.PROP_CAT_General,
                desc,
                Description
                );

            bag.AddProperty(this, "SmallImage",
                LocalAPIResources.GetString("PROP_Name_Small_image"),
                typeof(string),
                LocalAPIResources.GetString("PROP_Category_Small_image"),
                LocalAPIResources.GetString("PROP_Description_Small_image"),
                SmallImage,
                "Autodesk.AutoCAD.Customization.ImageFileNameEditor",
                PropertyConverters.NOCONVERTER,
                "Autodesk.AutoCAD.Customization.ImageFileNameValidator");

            bag.AddProperty(this, "LargeImage",
                LocalAPIResources.GetString("PROP_Name_Large_image"),
                typeof(string),
                LocalAPIResources.GetString("PROP_Category_Large_image"),
                LocalAPIResources.GetString("PROP_Description_Large_image"),
                LargeImage,
                "Autodesk.AutoCAD.Customization.ImageFileNameEditor",
                PropertyConverters.NOCONVERTER,
                "Autodesk.AutoCAD.Customization.ImageFileNameValidator");

            bag.AddProperty(this, "UseOwnIcon",
                LocalAPIResources.GetString("PROP_Name_UseOwnIcon"),
                typeof(bool),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_UseOwnIcon"),
                UseOwnIcon,
                "", PropertyConverters.LocalizedBooleanConverter
                );

            // The source toolbar is shown read-only, and only for flyouts that are not on a tool
            // panel.
            if (!(Parent is ToolPanel))
            {
                bag.AddProperty(this, "ToolbarReference",
                    LocalAPIResources.GetString("PROP_Name_SourceToolbar"),
                    typeof(XlateString),
                    Util.PROP_CAT_General,
                    LocalAPIResources.GetString("PROP_Description_SourceToolbar"),
                    ToolbarReference,
                    true
                    );
            }
            // In the build environment with modifications loaded, one boolean row is added per
            // modification. Each row is labelled with the group's display name and always shows
            // true.
            if (CustomizationSection.IsQuadatorBldEnv() && this.CustomizationSection.mDiffs != null)
            {

                foreach (CustomizationModification mod in this.CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", mod.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Toolbar Flyout available in " + mod.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }

        #endregion

        #region " Private member variables "

        private XlateString m_flyoutName;
        private XlateString m_description;
        private string m_smallImage;
        private string m_largeImage;
        private bool m_bUseOwnIcon;
        private bool m_bIsCircularReference;
        private string m_pTargetAlias;
        private string _loader;

        #endregion
    }

    /// <summary>
    /// A toolbar item hosting a built-in control chosen by ControlType; a custom control also keeps
    /// a name.
    /// </summary>
    [System.Xml.Serialization.XmlType]
    public class ToolbarControl : ToolbarItemBase
    {
        #region " Constructors/Destructors"

        internal ToolbarControl()
            : base(null)
        {
        }

        /// <summary>
        /// Sets the type only. The control has no parent, is placed in no toolbar and gets no UID
        /// from the base.
        /// </summary>
        public ToolbarControl(ControlType ct)
            : base(null)
        {
            m_control = ct;
        }

        /// <summary>
        /// Appends to the parent's items; a new custom control gets the default name
        /// "CustomControl".
        /// </summary>
        public ToolbarControl(ControlType ct, Toolbar parent)
            : base(parent)
        {
            m_control = ct;
            if (ct == ControlType.CustomControl)
            {
                CustomControlName = "CustomControl";
            }
            Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        /// <summary>
        /// Uses the same index rule as the flyout constructors.
        /// </summary>
        public ToolbarControl(ControlType ct, Toolbar parent, int index)
            : base(parent)
        {
            m_control = ct;
            if (ct == ControlType.CustomControl)
            {
                CustomControlName = "CustomControl";
            }
            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        /// <summary>
        /// Copies the type, and the name only for a custom control. The source's UID is not copied,
        /// so the copy keeps the one the base issued.
        /// </summary>
        public ToolbarControl(ToolbarControl source, Toolbar parent, int index)
            : base(parent)
        {
            m_control = source.ControlType;
            if (m_control == ControlType.CustomControl)
            {
                CustomControlName = source.CustomControlName;
            }
            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        #endregion

        #region " Public properties"

        [XmlAttribute()]
        public ControlType ControlType
        {
            get
            {
                return m_control;
            }
            set
            {
                // Changing the type away from CustomControl leaves the stored custom name in
                // place.
                if (m_control != value)
                {
                    m_control = value;
                    UpdateRevision();
                }
            }
        }

        public string Loader
        {
            get { return _loader; }
            set { _loader = value; }

        }


        /// <summary>
        /// A plain internal value; setting it bumps no revision and marks nothing modified.
        /// </summary>
        internal string CustomControlName
        {
            get
            {
                return _customControlName;
            }
            set
            {
                _customControlName = value;
            }
        }

        #endregion

        #region " CustomizationElement Members "

        /// <summary>
        /// Only passes the parent on; a control has no name or macro to register.
        /// </summary>
        internal override void PostProcess(ElementBase tb)
        {
            if (tb is ToolPanel )
                base.PostProcess((ToolPanel)tb);
            else
                base.PostProcess((Toolbar)tb);
        }
    
        /// <summary>
        /// The type is copied first, so the name is copied only when the new type is CustomControl.
        /// The UID follows the same case-insensitive rule as the flyout's Replace.
        /// </summary>
        public override void Replace(CustomizationElement item)
        {
            ToolbarControl ms = item as ToolbarControl;
            if (ms == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            ControlType = ms.ControlType;
            if (m_control == ControlType.CustomControl)
            {
                CustomControlName = ms.CustomControlName;
            }

            if (!Util.IsEqualNoCase(ElementID, ms.ElementID))
            {
                ElementID = ms.ElementID;
            }
        }

        internal override string GetUIDPrefix()
        {
            return "TBC" + UserPrefix();
        }


        /// <summary>
        /// Custom controls get no type row. On a tool panel the type list uses the known-control
        /// converter; with another parent it uses the toolbar converter; with no parent no row is
        /// added. The build-environment rows follow in every case.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            if (m_control != ControlType.CustomControl)
            {

                if (Parent is ToolPanel)
                {
                    bag.AddProperty(this, "ControlType",
                        LocalAPIResources.GetString("PROP_Name_Control"),
                        typeof(ControlType),
                        Util.PROP_CAT_General,
                        LocalAPIResources.GetString("PROP_Description_Control"),
                        ControlType,
                        "",
                        PropertyConverters.EnumDescConverterKnownControlType,
                        false);
                }
                else if (Parent != null)
                {
                    bag.AddProperty(this, "ControlType",
                        LocalAPIResources.GetString("PROP_Name_Control"),
                        typeof(ControlType),
                        Util.PROP_CAT_General,
                        LocalAPIResources.GetString("PROP_Description_Control"),
                        ControlType,
                        "",
                        PropertyConverters.EnumDescConverterToolbarControlType,
                        false);
                }
            }
            if (CustomizationSection.IsQuadatorBldEnv() && this.CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification mod in this.CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", mod.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Toolbar Control available in " + mod.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }

        /// <summary>
        /// Adds one read-only type row with the general enum converter. Custom controls add
        /// nothing, and no availability rows are added.
        /// </summary>
        public void FillReadOnlyPropertyBag(IPropertyBag bag)
        {
            if (m_control != ControlType.CustomControl)
            {
                bag.AddProperty(this, "ControlType",
                    LocalAPIResources.GetString("PROP_Name_Control"),
                    typeof(ControlType),
                    Util.PROP_CAT_General,
                    LocalAPIResources.GetString("PROP_Description_Control"),
                    ControlType,
                    "",
                    PropertyConverters.EnumDescConverter,
                    true);
            }
        }

        #endregion

        #region " Private member variables "

        private ControlType m_control;
        private string _loader;
        private string _customControlName;

        #endregion
    }

    /// <summary>
    /// A toolbar item that runs the menu macro named by MacroID; a button without a macro is a
    /// separator.
    /// </summary>
    [System.Xml.Serialization.XmlType]
    public class ToolbarButton : ToolbarItemBase, IReference
    {
        #region " Constructors/Destructors"

        internal ToolbarButton()
            : base(null)
        {
        }

        /// <summary>
        /// With no macro, this creates a separator appended to the parent.
        /// </summary>
        public ToolbarButton(Toolbar parent)
            : base(parent)
        {
            _macroID = null;
            Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        public ToolbarButton(Toolbar parent, int index)
            : base(parent)
        {
            _macroID = null;
            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        /// <summary>
        /// Writing _macroID directly skips the macro-reference update and revision bump that the
        /// MacroID setter performs. With a null name, the name is read from the macro in the UID
        /// table, so macroId must then name a MenuMacro.
        /// </summary>
        public ToolbarButton(string macroId, string name, Toolbar parent, int index)
            : base(parent)
        {
            _macroID = macroId;
            if (name == null)
            {
                MenuMacro m = (MenuMacro)CustomizationSection.UIDTable[macroId];
                name = m.macro.Name;
            }
            Name = name;
            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        /// <summary>
        /// A non-separator source gets a clone of its macro, and the copy points at that clone
        /// rather than at the source's macro; the MacroID setter then records the reference. A null
        /// source leaves an unattached separator.
        /// </summary>
        public ToolbarButton(ToolbarButton source, Toolbar parent, int index)
            : base(parent)
        {
            if (source == null)
            {
                return;
            }
            
            if (!source.IsSeparator)
            {
                MenuMacro copy = CustomizationSection.CloneMenuMacro(source.MenuMacroReference, false);
                MacroID = copy.ElementID;
            }
            Name = source.Name;
            // IsRowBreak is copied, but DrawSeparator and Loader are not and keep their defaults.
            IsRowBreak = source.IsRowBreak;

            if (index > -1 && index < Parent.ToolbarItems.Count)
                Parent.ToolbarItems.Insert(index, this);
            else
                Parent.ToolbarItems.Add(this);
            parent.FireModifiedEvent();
        }

        #endregion

        #region " Public properties"
        /// <summary>
        ///  read-only
        /// </summary>
        [XmlAttribute()]
        public bool IsSeparator
        {
            // Any button whose MacroID is null counts as a separator, so assigning a MacroID turns
            // a separator into a button.
            get
            {
                return (MacroID == null);
            }
        }


        /// <summary>
        /// Set without touching the revision.
        /// </summary>
        public bool IsRowBreak
        {
            get
            {
                return m_isRowBreak;
            }
            set
            {
                m_isRowBreak = value;
            }
        }

        public string Loader
        {
            get { return m_loader; }
            set { m_loader = value; }

        }


        /// <summary>
        /// Starts true; setting it bumps no revision.
        /// </summary>
        public bool DrawSeparator
        {
            get
            {
                return m_drawSeparator;
            }
            set
            {
                m_drawSeparator = value;
            }
        }



        /// <summary>
        /// On a change, the wrapper's macro reference for this button moves from the old UID to the
        /// new one, and the revision is bumped.
        /// </summary>
        public virtual string MacroID
        {
            get
            {
                return _macroID;
            }
            set
            {
                if (_macroID != value)
                {
                    string oldValue = _macroID;
                    _macroID = value;
                    // While the file is being parsed, macro references are not updated here.
                    // PostProcess registers them instead through AddMacroRef.
                    if (!CustomizationSection.IsParsing)
                        GetCUI().UpdateMacroRef(oldValue, _macroID, this);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Resolved through the section's UID table on each call, so it follows later changes to
        /// MacroID; a UID held by a non-macro element makes the cast throw.
        /// </summary>
        public MenuMacro MenuMacroReference
        {
            get
            {
                return (MenuMacro)CustomizationSection.UIDTable[MacroID];
            }
        }

        /// <summary>
        /// Unchanged text is ignored; new text goes through XlateString.Assign and bumps the
        /// revision.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string Name
        {
            get
            {
                return XlateString.ToString(_name);
            }
            set
            {
                if (Name != value)
                {
                    _name = XlateString.Assign(this, _name, value);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Raw access for the file reader; it causes no revision change.
        /// </summary>
        internal XlateString SerializedName
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }

        #endregion

        #region " CustomizationElement Members "

        /// <summary>
        /// Copies the name, then the macro (which moves the macro reference), then the UID under
        /// the case-insensitive rule. Other element kinds throw InvalidCastException.
        /// </summary>
        public override void Replace(CustomizationElement item)
        {
            ToolbarButton ms = item as ToolbarButton;
            if (ms == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            Name = ms.Name;
            MacroID = ms.MacroID;
            if (!Util.IsEqualNoCase(ElementID, ms.ElementID))
            {
                ElementID = ms.ElementID;
            }
        }

        /// <summary>
        /// The parent must be a ToolPanel or a Toolbar. Row breaks and separators skip name
        /// handling; other buttons register their name's XlateString.
        /// </summary>
        internal override void PostProcess(ElementBase tb)
        {
            if (tb is ToolPanel)
                base.PostProcess((ToolPanel)tb);
            else
                base.PostProcess((Toolbar)tb);

            if(!IsRowBreak && !IsSeparator)
            {
                CustWrap cuiw = GetCUI();
                // A button read without a name takes its macro's name through the public setter,
                // which bumps the revision.
                if (_name == null) 
                {
                    MenuMacro menacro = cuiw.getMenuMacro(MacroID);
                    Name = menacro.macro.Name;
                }
                this.CustomizationSection.UIDTable.PostProcessXlateString(_name);
            }
 
			// Runs for every button. AddMacroRef finds MacroID by reflection and returns at once
			// for separators, whose MacroID is null.
			CustomizationReference.AddMacroRef(this);
        }

        /// <summary>
        /// Button UIDs start with "TBB", followed by "U" outside the build environment.
        /// </summary>
        internal override string GetUIDPrefix()
        {
            return "TBB" + UserPrefix();
        }

        /// <summary>
        /// A separator shows one read-only IsSeparator row and returns before the build-environment
        /// rows. Other buttons show the name, the macro's properties and the macro UID.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            if (IsSeparator)
            {
                bag.AddProperty(this, "IsSeparator",
                  LocalAPIResources.GetString("PROP_Name_Is_separator"),
                  typeof(bool),
                  Util.PROP_CAT_General,
                  LocalAPIResources.GetString("PROP_Description_Is_separator"),
                  IsSeparator,
                  "",
                  PropertyConverters.LocalizedBooleanConverter,
                  true);
                return;
            }
            else
            {
                //  properties on menu item
                bag.AddProperty(this, "Name",
                    LocalAPIResources.GetString("PROP_Name_Name"),
                    typeof(string),
                    Util.PROP_CAT_Display_Name,
                    LocalAPIResources.GetString("PROP_Description_MenuItem_Name"),
                    Name);

                addProperties(bag, true, true);
            }
            if (CustomizationSection.IsQuadatorBldEnv() && this.CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification mod in this.CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", mod.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Toolbar Button available in " + mod.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
                }
            }

        }


        /// <summary>
        /// When the UID resolves, the macro adds its own properties as the flags ask; the macro UID
        /// is then added as a read-only advanced row.
        /// </summary>
        protected void addProperties(IPropertyBag bag, bool includeImages, bool includeName)
        {
            MenuMacro mmacro = MenuMacroReference;
            if (mmacro != null)
            {
                mmacro.macro.addProperties(bag, includeImages, includeName);
            }
            string desc = string.Format(
                LocalAPIResources.GetString("PROP_Description_UID"),
                LocalAPIResources.GetString("NAME_MenuItem")
                );
            bag.AddProperty(this, "MacroID",
                LocalAPIResources.GetString("PROP_Name_UID"),
                typeof(string),
                Util.PROP_CAT_Advanced,
                desc,
                MacroID,
                true
                );
        }

        #endregion

        #region " Private member variables "

        [System.Xml.Serialization.XmlAttribute()]
        private bool m_isRowBreak;
        private string m_loader;

        private bool m_drawSeparator = true;
        private string _macroID;
        XlateString _name;

        #endregion
    }

    /// <summary>
    /// A reference from a Panel to a tool panel by alias. It is versioned but is not a
    /// CustomizationElement, so it carries no UID.
    /// </summary>
    public class ToolPanelRef : VersionableElement
    {
        internal ToolPanelRef()
            : base(null)
        {
        }

        /// <summary>
        /// The tool panel's first alias becomes the reference, and a tool panel without aliases
        /// leaves it null. The position makes this the panel's upper or lower panel; any other
        /// position attaches it nowhere.
        /// </summary>
        public ToolPanelRef(ToolPanel tp, Panel parent, PanelPosition ps) : base(parent)
        {
            if (tp.Aliases.Count > 0)
            {
                PanelReference = tp.Aliases[0];
            }

            if (PanelPosition.Upper == ps)
            {
                parent.UpperPanel = this;
            }
            else if (ps == PanelPosition.Lower)
            {
                parent.LowerPanel = this;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute]
        public string PanelReference
        {
            get
            {
                return m_pUID;
            }
            set
            {
                // Only a change bumps the revision.
                if (m_pUID != value)
                {
                    m_pUID = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Typed access to the owning Panel; moving the reference to a different panel bumps the
        /// revision.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute]
        public new Panel Parent
        {
            get
            {
                return (Panel)base.Parent;
            }
            set
            {
                if (value != Parent)
                {
                    base.Parent = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Adds nothing to the base step; the reference needs no UID or name registration.
        /// </summary>
        internal override void PostProcess(ElementBase panel)
        {
            base.PostProcess(panel);
        }

        #region Private member variables

        private string m_pUID;

        #endregion
    }
}
