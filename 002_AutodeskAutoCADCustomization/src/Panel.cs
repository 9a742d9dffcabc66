using System;
using System.Xml.Serialization;

#pragma warning disable 1591
namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
    /// Panels are grouped into Panel Sets that are in turn grouped into Control Parts that are in
    /// turn grouped into Dashboards. Each Panel consists of two Tool Panels, an upper one and an 
    /// optional lower one.
    /// </summary>
	/// 
    /// <name>AcCui Panel</name>
    /// <namespace>Autodesk.AutoCAD.Customization</namespace>
    ///
    /// <library>acmgdinternal.lib</library>
    public class Panel : CustomizationElement, IImageContainer
	{	
        private ToolPanelRef m_upperPanel;
        private ToolPanelRef m_lowerPanel;
        private XlateString _name;
        private AliasCollection _aliases;
        private string m_smallImage;
        private string m_largeImage;
        private XlateString m_description;
        #region Constructors

        internal Panel()
           :base(null)
        {
            _aliases = new AliasCollection(this);
        }

		/// <summary>
        /// Creates a new Panel with a unique default name as child of Panel Set <paramref>parent</paramref>.
        /// </summary>
        /// 
        /// <param name="parent">The Panel Set in which this Panel is to be defined.</param>
        ///
        public Panel(PanelSet parent)
            : this(parent, (ToolPanelRef)null, (ToolPanelRef)null)
        {
        }

		/// <summary>
        /// Create a new Panel as child of Panel Set <paramref>parent</paramref>.
        /// </summary>
        /// 
        /// <param name="name">Name of the Panel to be created.</param>
        /// <param name="parent">The Panel Set in which this Panel is to be defined.</param>
        ///
        public Panel(string name, PanelSet parent)
            : this(name, parent, (ToolPanelRef)null, (ToolPanelRef)null)
        {
        }

        /// <summary>
        /// Create a new Panel as child of PanelSet <paramref>parent</paramref> with upper and
        /// lower tool panels as external references.
        /// </summary>
        /// 
        /// <param name="name">Name of the Panel to be created.</param>
        /// <param name="parent">The Panel Set in which this Panel is to be defined.</param>
        /// <param name="upper">First tool panel in the Panel. Cannot be null.</param>
        /// <param name="lower">Second tool panel in the Panel. Can be null.</param>
        ///
        internal Panel(string name, PanelSet parent,
                     ToolPanelRef upper, ToolPanelRef lower)
            : base(parent)
        {
            ConstructGuts(name, parent, upper, lower);
        }

		/// <summary>
        /// Create a new Panel as child of PanelSet <paramref>parent</paramref> with upper and
        /// lower tool panels as external references.
        /// </summary>
        /// 
        /// <param name="parent">The Panel Set in which this Panel is to be defined.</param>
        /// <param name="upper">First tool panel in the Panel. Cannot be null.</param>
        /// <param name="lower">Second tool panel in the Panel. Can be null.</param>
        ///
        internal Panel(
            PanelSet parent, 
            ToolPanelRef upper, ToolPanelRef lower)
            : base(parent)
        {
            // Probes default names with suffixes 1, 2, 3, ... until one is neither a Panel name
            // nor an alias in the parent Panel Set; with names and aliases for suffixes 1 and 2
            // taken, the first free result is the default name followed by 3.
            bool bNameFree = false;
            string tempName = null;
            string defname = LocalAPIResources.GetString("CSTW_DefaultPNLName");
            int i = 1;
            while (!bNameFree)
            {
                tempName = defname + i.ToString();
                // Parent is read from base.Parent, which the base constructor has already set from
                // parent, so it is valid here before ConstructGuts runs.
                bNameFree = Parent.Panels.IsNameFree(tempName);
                // A candidate that only appears as an alias of another Panel is still rejected,
                // because alias lookups would resolve to that other Panel.
                if (bNameFree && Parent.Panels.FindPanelWithAlias(tempName) != null)
                {
                    bNameFree = false;
                }
                i++;
            }
            ConstructGuts(tempName, parent, upper, lower);
        }

        private void ConstructGuts(string name, PanelSet parent,
                     ToolPanelRef upper, ToolPanelRef lower)
        {
            // Upper must hold a tool panel whenever lower does, so a lone lower panel is moved
            // into the upper slot instead of being rejected.
            if (upper == null && lower != null)
            {
                // Upper cannot be null, if it is, switch lower to upper.
                upper = lower;
                lower = null;
            }
            // The tool panel references are assigned before the name check, so a null name throws
            // only after UpperPanel and LowerPanel have already been set.
            UpperPanel = upper;
            LowerPanel = lower;
            if (name == null)
            {
                // The message argument describes the problem, while the first argument is the null
                // name itself, so the exception carries no parameter name.
                throw new System.ArgumentNullException(name, "Create Panel with null name");
            }
            Name = name;
            // The alias collection is created here rather than in the constructor, and the name is
            // always its first alias so the Panel can be found by alias as well as by name.
            _aliases = new AliasCollection(this);
            _aliases.Add(name);
            // Registration in the parent's collection comes last, so the Panel is added only once
            // its name and aliases are complete.
            parent.Panels.Add(this);
        }

		/// <summary>
        /// Create a new Panel as child of PanelSet <paramref>parent</paramref> from copying
        /// another Panel (<paramref>source</paramref>
        /// </summary>
        /// 
        /// <param name="parent">The Panel Set in which this Panel is to be defined.</param>
        /// <param name="source">Panel on which this Panel is to be based</param>
        /// <param name="index">Position at which the Panel is inserted; out of range appends it.</param>
        ///
        public Panel(PanelSet parent, Panel source, int index)
            : base(parent)
        {
            // With a null source the Panel is never named, never given aliases and never added to
            // the Panel Set; its alias collection stays null.
            if (source == null)
            {
                return;
            }
            Name = source.Name;
            _aliases = new AliasCollection(this, source.Aliases);
            // The same clone action is passed by reference to both clones, so a choice made while
            // cloning the upper tool panel carries over to the lower one.
            ContainerCloneAction containeraction = ContainerCloneAction.Rename;
            if (source.UpperToolPanel != null)
            {
                // The source's tool panels are cloned rather than shared, so editing the copy's
                // tool panels leaves the source unchanged.
                ToolPanel clone = this.CustomizationSection.MenuGroup.ToolPanels.Clone(source.UpperToolPanel, null, ref containeraction);
                // The ToolPanelRef constructor is relied on to attach itself to this Panel at the
                // given position; the new object is not kept here.
                new ToolPanelRef(clone, this, PanelPosition.Upper);
            }
            if (source.LowerToolPanel != null)
            {
                ToolPanel clone = this.CustomizationSection.MenuGroup.ToolPanels.Clone(source.LowerToolPanel, null, ref containeraction);
                new ToolPanelRef(clone, this, PanelPosition.Lower);
            }
            // The image fields are written directly, so no ImageUpdated event or revision update
            // fires while the copy is being built.
            m_largeImage = source.LargeImage;
            m_smallImage = source.SmallImage;

            // An index of -1 or one past the end appends; for a set of 3 Panels, index 3 appends
            // and index 2 inserts before the last one.
            if (index > -1 && index < Parent.Panels.Count)
            {
                Parent.Panels.Insert(index, this);
            }
            else
            {
                Parent.Panels.Add(this);
            }
            // The modified event is raised on the parent set, because the set's collection is what
            // changed.
            parent.FireModifiedEvent();
        }
        #endregion

        #region Properties
        /// <summary>
        /// Upper Tool Panel - cannot be null.
        /// </summary>
        /// 
        public ToolPanelRef UpperPanel
        {
            get
            {
                return m_upperPanel;
            }

            set
            {
                // Reassigning the same reference does nothing, which avoids an unnecessary
                // revision bump.
                if (value != m_upperPanel)
                {
                    m_upperPanel = value;
                    // During parsing the reference's parent link is not set here; PostProcess
                    // later runs on the reference with this Panel once the file has been read.
                    if (!CustomizationSection.IsParsing && m_upperPanel != null)
                    {
                        m_upperPanel.Parent = this;
                    }
                    // Any change in the reference, including clearing it, counts as a revision
                    // change.
                    UpdateRevision();
                }
            }

        }

        /// <summary>
        /// Lower Tool Panel - can be null.
        /// </summary>
        /// 
        public ToolPanelRef LowerPanel
        {
            get
            {
                return m_lowerPanel;
            }

            set
            {
                if (value != m_lowerPanel)
                {
                    m_lowerPanel = value;
                    // The same parsing rule as UpperPanel applies: the parent link is deferred
                    // while the file is being read.
                    if (!CustomizationSection.IsParsing && m_lowerPanel != null)
                    {
                        m_lowerPanel.Parent = this;
                    }
                    UpdateRevision();
                }
            }

        }

        /// <summary>
        /// Upper Tool Panel.
        /// </summary>
        /// 
        public ToolPanel UpperToolPanel
        {
            get
            {
                if (m_upperPanel != null)
                {
                    // The reference stores only an alias, so the ToolPanel is looked up in the
                    // menu group each time; the result is null if no tool panel carries that
                    // alias.
                    return this.CustomizationSection.MenuGroup.ToolPanels.FindToolPanelWithAlias(m_upperPanel.PanelReference);
                }
                return null;
            }
        }

        /// <summary>
        /// Lower Tool Panel.
        /// </summary>
        /// 
        public ToolPanel LowerToolPanel
        {
            get
            {
                if (m_lowerPanel != null)
                {
                    return this.CustomizationSection.MenuGroup.ToolPanels.FindToolPanelWithAlias(m_lowerPanel.PanelReference);
                }
                return null;
            }
        }

        /// <summary>
        /// Gets or sets the name of the Panel. This is the primary (and user-readable) identifier of
        /// the Panel.
        /// </summary>
        /// 
        [XmlIgnore]
        public string Name
        {
            get
            {
                return XlateString.ToString(_name);
            }

            set
            {
                // An empty name is rejected before comparison, so a Panel can never have its name
                // cleared.
                if (Util.IsEmpty(value))
                {
                    string message = string.Format(LocalAPIResources.GetString("ERROR_value_cannot_be_blank"), "Name");
                    throw new ArgumentOutOfRangeException(message);
                }
                // XlateString.Assign runs only when the visible text differs, so setting the same
                // name adds no revision.
                if (Name != value)
                {
                    String oldName = Name;
                    _name = XlateString.Assign(this, _name, value);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// XML reads and writes the translatable string directly; the public Name property is
        /// ignored by the serializer to avoid a second element.
        /// </summary>
        [XmlElement("Name")]
        internal XlateString SerializedName
        {
            get { return _name; }
            set
            {
                // The deserializer writes through here with no validation and no revision update.
                _name = value;
            }
        }

        /// <summary>
        /// Aliases for Panel.
        /// </summary>
        /// 
        [XmlElement("Alias", typeof(string))]
        public AliasCollection Aliases
        {
            get { return _aliases; }
        }


        /// <summary>
        /// Gets or sets the image used for the Panel when it is not part of a Dashboard Panel
        /// Set element. See also Dashboard and Panel Sets for background on how the images are displayed.
        /// When this image is set, the LargeImage is set to the same image.
        /// 
        /// If SmallImage is empty and LargeImage is not, when this Panel is displayed outside of a Panel Set,
        /// the image will be a 16x16 version the image provided by LargeImage.
        /// 
        /// A warning will be issued for any image that is of a size different from normal for small images.
        /// 
        /// Normally images are specified as the name of the image that will be loaded.
        /// Images that are not part of AutoCAD must be available to AutoCAD using the SupportPath mechanism,
        /// either in the registry or the program directory, or in a subdirectory of the program directory.
        /// If the file specified is not found in these paths, a warning will be issued. 
        /// 
        /// To take advantage of the Express Tools images that ship with AutoCAD, the name of the image 
        /// in the image file is used. For example, in Icons/Express..bmp e_Md16-1.png can be 
        /// used as the name of the file to include that bitmap.
        /// 
        /// There are also built in images use names such as e_Area16, which can be used on any platform.
        /// 
        /// On Windows, in addition to the support path above, it is also possible to use resource strings
        /// for bitmaps. A resource string takes the form [icon,<resource dll path>,<resource number>.
        /// 
        /// When saving the SmallImage, on Windows as many as possible of the paths specified as
        /// AutoCAD support paths will be stripped off as possible from the image name. 
        /// </summary>
        /// 
        public string SmallImage
        {
            get
            {
                return m_smallImage;
            }
            set
            {
                // Only an actual change updates the revision and raises ImageUpdated with the old
                // and new image names.
                if (m_smallImage != value)
                {
                    String old = m_smallImage;
                    m_smallImage = value;
                    UpdateRevision();
                    FireImageUpdated(old, value);
                }
            }
        }

        /// <summary>
        /// Gets or sets the image used when this Panel is displayed as part of a Panel Set. See also
        /// Dashboard and Panel Sets for background on how the images are displayed.
        /// 
        /// A warning will be issued for any image that is of a size different from normal for large images.
        /// 
        /// Normally images are specified as the name of the image that will be loaded.
        /// Images that are not part of AutoCAD must be available to AutoCAD using the SupportPath mechanism,
        /// either in the registry or the program directory, or in a subdirectory of the program directory.
        /// If the file specified is not found in these paths, a warning will be issued. 
        /// 
        /// To take advantage of the Express Tools images that ship with AutoCAD, the name of the image 
        /// in the image file is used. For example, in Icons/Express.bmp
        /// e_Area24-1.bmp can be used as the name 
        /// of the file to include that bitmap. 
        /// 
        /// There are also built in images that can can be used on any platform. Their
        /// name must be the name of the image, for example, e_Area24 or e_Md24.
        /// 
        /// On Windows, in addition to the support path above, it is also possible to use resource strings
        /// for bitmaps. A resource string takes the form [icon,<resource dll path>,<resource number>.
        /// 
        /// When saving the LargeImage, on Windows as many as possible of the paths specified as
        /// AutoCAD support paths will be stripped off as possible from the image name. 
        /// </summary>
        /// 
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
                    String old = m_largeImage;
                    m_largeImage = value;
                    UpdateRevision();
                    FireImageUpdated(old, value);
                }
            }
        }

        /// <summary>
        /// Defines the Description element of the Panel. This is particularly important in ReadMe customizations.
        /// 
        /// http://www.w3.org/TR/REC-xml/; see the XML Recommendation of 10 February 1998.
        /// </summary>
        /// 
        [XmlIgnore]
        public string Description
        {
            get
            {
                return XlateString.ToString(m_description);
            }
            set
            {
                // A change that yields the same text is ignored, so no revision update happens.
                if (Description != value)
                {
                    m_description = XlateString.Assign(this, m_description, value);
                    UpdateRevision();
                }
            }
        }
        [XmlElement("Description")]
        internal XlateString SerializedDescription
        {
            get { return m_description; }
            set
            {
                m_description = value;
            }
        }
        #endregion

        #region Events/Delegates
        public event ImageUpdatedEventHandler ImageUpdated;

        /// <summary>
        /// The handler is read twice without being copied, so this assumes subscribers are not
        /// removed from another thread in between.
        /// </summary>
        private void FireImageUpdated(string oldImage, string newImage)
        {
            if (ImageUpdated != null)
            {
                ImageUpdated(this,
                             new ImageUpdatedEventArgs(oldImage, newImage));
            }
        }
        #endregion

        #region Other Public Methods
        /// <summary>
        /// This function performs the second stage of the two-stage panel
        /// resolution process. 
        /// 
        /// The first stage parsed the file and built up a list of unresolved
        /// references. This stage
        /// goes through those references and completes the resolution.
        /// </summary>
        /// 
        internal override void PostProcess(ElementBase pst)
        {
            // Base processing runs first, before aliases and tool panel references are resolved.
            base.PostProcess(pst);

            // A Panel read from a file with no Alias elements gets its name as its only alias,
            // keeping the same rule that constructors apply.
            if (Aliases.Count <= 0)
            {
                Aliases.Add(Name);
            }
            // Each tool panel reference is resolved with this Panel as its parent, finishing the
            // link skipped by the property setters during parsing.
            if (m_upperPanel != null)
            {
                m_upperPanel.PostProcess(this);
            }
            if (m_lowerPanel != null)
            {
                m_lowerPanel.PostProcess(this);
            }
            // Only the name is handed to the UID table; the description is not processed here.
            this.CustomizationSection.UIDTable.PostProcessXlateString(_name);
        }

        #endregion
        #region ISerialize Member Functions

        /// <summary>
        /// The Panel Set this Panel is a child of.
        /// </summary>
        /// 
        [XmlIgnore]
        public PanelSet Parent
        {
            get
            {
                return (PanelSet)base.Parent;
            }
            set
            {
                base.Parent = value;
            }
        }
        public override void Replace(CustomizationElement element)
        {
            // Any element that is not a Panel, including null, is rejected with
            // InvalidCastException.
            Panel panel = element as Panel;

            if (panel == null)
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            Name = panel.Name;
            Description = panel.Description;

            // A clone action shared across both clones, as in the copy constructor.
            ContainerCloneAction containeraction = ContainerCloneAction.Rename;
            if (panel.UpperToolPanel != null)
            {
                ToolPanel newPanel = this.CustomizationSection.MenuGroup.ToolPanels.Clone(panel.UpperToolPanel, null, ref containeraction);
                // The new reference attaches itself at the upper position; the existing reference
                // is not cleared first.
                new ToolPanelRef(newPanel, this, PanelPosition.Upper);
            }
            else
            {
                // A source without an upper tool panel clears this Panel's upper reference instead
                // of keeping the old one.
                UpperPanel = null;
            }
            if (panel.LowerToolPanel != null)
            {
                ToolPanel newPanel = this.CustomizationSection.MenuGroup.ToolPanels.Clone(panel.LowerToolPanel, null, ref containeraction);
                new ToolPanelRef(newPanel, this, PanelPosition.Lower);
            }
            else
            {
                LowerPanel = null;
            }

            // The images are copied straight into the fields, so no ImageUpdated event fires here;
            // the single modified event below covers the whole replacement.
            this.m_largeImage = panel.LargeImage;
            this.m_smallImage = panel.SmallImage;
            FireModifiedEvent();
        }

        internal override string GetUIDPrefix()
        {
            // Element IDs for Panels start with PNL, followed by the user prefix.
            return "PNL" + UserPrefix();
        }
        
        /// <summary>
        /// The Name entry is read-only unless this is the build environment or the element has been
        /// modified by the user.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            //Name
            bag.AddProperty(this,
                "Name",
                LocalAPIResources.GetString("PROP_Name_Name"),
                typeof(string),
                Util.PROP_CAT_General,
                LocalAPIResources.GetString("PROP_Description_PopMenu_Name"),
                Name,
                !CustomizationSection.IsBldEnv() && !UserModified());

            string itemTypeS = LocalAPIResources.GetString("NAME_Panel");
            string tipTextS = string.Format(LocalAPIResources.GetString("PROP_DESC_Description"), itemTypeS);

            //Description
            bag.AddProperty(this,
                "Description",
                LocalAPIResources.GetString("PROP_Name_Description"),
                typeof(string),
                Util.PROP_CAT_General,
                tipTextS,
                Description);
            
            tipTextS = string.Format(LocalAPIResources.GetString("PROP_Description_Aliases"), itemTypeS);
            // A read-only section shows Aliases as a single string, while an editable section uses
            // a string array with the alias editor.
            bag.AddProperty(this,
                "Aliases",
                LocalAPIResources.GetString("PROP_Name_Aliases"),
                this.CustomizationSection.ReadOnly ? typeof(string) : typeof(string[]),     //bug 195146
                Util.PROP_CAT_Advanced,
                tipTextS,
                this.Aliases,
                "Autodesk.AutoCAD.Customization.AliasEditor",
                PropertyConverters.StringCollectionConverter);

            // unique id
            tipTextS = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), itemTypeS);
            // The element ID is always shown read-only.
            bag.AddProperty(this,
                "ElementID",
                LocalAPIResources.GetString("PROP_Name_UID"),
                typeof(string),
                Util.PROP_CAT_Advanced,
                tipTextS,
                ElementID,
                true);

            bag.AddProperty(this,
                            "SmallImage",
                            LocalAPIResources.GetString("PROP_Name_Small_image"),
                            typeof(string),
                            LocalAPIResources.GetString("PROP_Category_Small_image"),
                            LocalAPIResources.GetString("PROP_Description_Small_image"),
                            this.SmallImage,
                            "Autodesk.AutoCAD.Customization.ImageFileNameEditor",
                            PropertyConverters.NOCONVERTER,
                            "Autodesk.AutoCAD.Customization.ImageFileNameValidator");
            bag.AddProperty(this,
                "LargeImage",
                LocalAPIResources.GetString("PROP_Name_Large_image"),
                typeof(string),
                LocalAPIResources.GetString("PROP_Category_Large_image"),
                LocalAPIResources.GetString("PROP_Description_Large_image"),
                this.LargeImage,
                "Autodesk.AutoCAD.Customization.ImageFileNameEditor",
                PropertyConverters.NOCONVERTER,
                "Autodesk.AutoCAD.Customization.ImageFileNameValidator");

            // In the build environment only, one boolean row is added for each difference set,
            // always shown as true.
            if (CustomizationSection.IsQuadatorBldEnv()
                && CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification mod in CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this,
                        string.Empty,
                        mod.MenuGroupDisplayName,
                        typeof(bool),
                        Util.PROP_CAT_Internal,
                        "Is this Panel available in " + mod.MenuGroupName + " products?",
                        true,
                        "",
                        PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }
        #endregion
    }
}
