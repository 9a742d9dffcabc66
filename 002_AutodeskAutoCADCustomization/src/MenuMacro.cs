#region Namespaces
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
#endregion

namespace Autodesk.AutoCAD.Customization
{
    #region Class MenuMacro
    /// <summary>
    /// A MenuMacro holds every revision of one macro in Macros; the one with the highest Revision
    /// is exposed through the macro property and is what views edit.
    /// </summary>
    [XmlType()]
    public class MenuMacro : CustomizationElement
    {
        /// <summary>
        /// Collection of menu macros.
        /// </summary>
        [XmlElement("Macro", typeof(Macro))]
        public MacroCollection Macros;

        /// <summary>
        /// Store the previous UID to update cui internal structures when user
        /// sets uid directly at the API
        /// </summary>
        private string previous_prvtUID;

        /// <summary>
        /// Base constructor for serialization
        /// </summary>
        internal MenuMacro() : base(null) { }

        #region Constructors
        /// <summary>
        /// Constructor (only used by menu Editor)
        /// </summary>
        /// <param name="parent">Menu Macro group</param>
        /// <param name="name">Macro name</param>
        /// <param name="command">Macro content</param>
        /// <param name="tag">Macro tag</param>
        public MenuMacro(
            MacroGroup parent,
            string name,
            string command,
            string tag)
            : this(parent, name, command, tag, null, MacroType.Any, null, null, null)
        {
        }

        /// <summary>
        /// Constructor (only used by menu Editor)
        /// </summary>
        /// <param name="parent">Menu Macro group</param>
        /// <param name="name">Macro name</param>
        /// <param name="command">Macro content</param>
        /// <param name="tag">Macro tag</param>
        /// <param name="macroType">Macro type</param>
        public MenuMacro(
            MacroGroup parent,
            string name,
            string command,
            string tag,
            MacroType macroType)
            : this(parent, name, command, tag, null, macroType, null, null, null)
        {
        }

        /// <summary>
        /// inner constructor for code reuse
        /// </summary>
        /// <param name="parent">Menu Macro group</param>
        /// <param name="name">Macro name</param>
        /// <param name="command">Macro content</param>
        /// <param name="tag">Macro tag</param>
        /// <param name="helpStr">Macro help string</param>
        /// <param name="mType">Macro type</param>
        /// <param name="smlImage">Small image</param>
        /// <param name="lgImage">Large Image</param>
        /// <param name="labelID">Label ID</param>
        internal MenuMacro(
            MacroGroup parent,
            String name,
            String command,
            String tag,
            String helpStr,
            MacroType mType,
            String smlImage,
            String lgImage,
            String labelID)
            : base(parent)
        {
            // A null tag keeps the UID the base type assigns; only a supplied tag overrides it.
            if (tag != null)
                ElementID = tag;

            // Macros must exist before AddMacro runs, since the group and other code read macro
            // right after registration.
            Macros = new MacroCollection();
            Macro macro = new Macro(name, command, helpStr, mType,
                                    smlImage, lgImage, labelID, this);
            Macros.Add(macro);
            // Registering with the group also sets Parent again, so the new macro is reachable
            // from MenuMacros from this point on.
            Parent.AddMacro(this);
        }

        /// <summary>
        /// Internal Constructor for creating unique menuMacros for 
        /// registering them for retainer mechanism
        /// Indivisdual properties are per Macro specification
        /// </summary>
        /// <param name="id">Id of the MenuMacro</param>
        /// <param name="name">name of the first macro</param>
        /// <param name="command">command of the first macro</param>
        /// <param name="helpStr">help string of the first macro</param>
        /// <param name="smlImage">small image of the first macro</param>
        /// <param name="lgImage">large image of the first macro</param>
        public MenuMacro(
            String id,
            String name,
            String command,
            String helpStr,
            String smlImage,
            String lgImage)
            : base(null)
        {
            // Parent is null here, so the ElementID setter skips the ClassA guard, the UID
            // remapping and SetIsModified.
            ElementID = id;
            Macros = new MacroCollection();
            // This macro is never added to a MacroGroup, so it stays out of MenuMacros.
            Macro macro = new Macro(name, command, helpStr, smlImage, lgImage);
            Macros.Add(macro);
        }

        /// <summary>
        /// Constructor that clones another MenuMacro, a shallow clone by default
        /// </summary>
        /// <param name="menuMacIn">The MenuMacro to clone</param>
        /// <param name="parent">The MacroGroup to parent this new MenuMacro</param>
        /// <param name="DeepClone">Specifies this should be a deep clone (containing
        /// all revisions) if true, or just the latest macro if false.</param>
        public MenuMacro(MenuMacro menuMacIn, MacroGroup parent, bool DeepClone) : base(parent)
        {
            // Setting the UID only when it differs avoids a needless UID remap and modified flag
            // when the base type already produced the same value.
            if (ElementID != menuMacIn.ElementID)
                ElementID = menuMacIn.ElementID;

            Macros = new MacroCollection();
            // A deep clone copies every revision in its stored order; a shallow clone copies only
            // the highest revision, so the copy has exactly one entry.
            if (DeepClone)
           {
                foreach (Macro mac in menuMacIn.Macros)
                {
                    Macro macro = new Macro(mac, this);
                    Macros.Add(macro);
                }
           }
            else
            {
                Macro macro = new Macro(menuMacIn.macro, this);
                Macros.Add(macro);
            }
            // Registration comes last so the group never holds a MenuMacro whose Macros list is
            // still empty.
            Parent.AddMacro(this);
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Once a UID is set on a ClassA macro outside the build environment, later assignments are
        /// silently ignored.
        /// </summary>
        public override String ElementID
        {
            set
            {
                // don't set it if we are trying to set the UID to some other value
                // using a MenuMacro (non-ClassA) that has already been set
                if ((ElementID != null) &&
                       (Parent != null) &&
                       (Parent.IsClassA()) &&
                       (!CustomizationSection.IsBldEnv())
                   )
                    return;

                // The old UID is remembered so that references keyed by it can be moved to the new
                // value.
                previous_prvtUID = ElementID;
                base.ElementID = value;

                if (Parent != null)
                {
                    CustWrap cui = GetCUI();
                    // A first assignment (old UID null) or an assignment of the same value does
                    // not remap anything.
                    if (previous_prvtUID != null &&
                        previous_prvtUID != ElementID &&
                        cui != null)
                    {
                        // User is setting a new UID to this MenuMacro at the
                        // API, so update all the internal structures that depend
                        // on this value so that everything is consistent.
                        cui.updateMenuMacroUid(previous_prvtUID, ElementID);
                        // After remapping, the stored UID matches the current one so a repeat
                        // assignment does nothing.
                        previous_prvtUID = ElementID;
                    }
                    // Any accepted assignment on a parented macro marks the macro groups
                    // collection modified, even when nothing was remapped.
                    SetIsModified();
                }
            }

            get { return base.ElementID; }
        }

        /// <summary>
        /// Internal Property for Revision number
        /// </summary>
        internal Revision Revision
        {
            // Always returns null; revision data lives on each Macro in Macros.
            get { return null; }
        }

        /// <summary>
        /// Internal Property to allow setting Revision while Deserializing
        /// </summary>
        internal Revision SerializedRevision
        {
            // Accepts and discards the value, so deserialized revision data set here is not kept.
            set { }
        }


        [XmlIgnore()]
        public new MacroGroup Parent
        {
            get { return (MacroGroup)base.Parent; }
            set { base.Parent = value; }
        }


        [XmlIgnore()]
        public Macro macro
        {
            get
            {
                // Throws if Macros is empty; every constructor and PostProcess path shown adds or
                // expects at least one entry.
                Macro maxRevMacro = Macros[0];
                for (int ind = 1, mlen = Macros.Count; ind < mlen; ind++)
                {
                    Macro macToTest = Macros[ind];
                    // Strict comparison keeps the earliest entry when revisions tie, e.g.
                    // revisions [1, 3, 3] return the first 3.
                    if (maxRevMacro.Revision < macToTest.Revision)
                        maxRevMacro = macToTest;
                }
                return maxRevMacro;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Revisions are handled per Macro (see duplicateMe), so nothing happens at this level.
        /// </summary>
        public override void SetRevision()
        {
            return;
        }

        /// <summary>
        /// Function to be called from the UI to update the Menu Revision
        /// </summary>
        public void duplicateMe(Macro mac)
        {
            // Only a macro in this list that the user has not yet modified, and only outside the
            // build environment, gets a new user revision; anything else just has its revision
            // updated in place.
            if (Macros.Contains(mac) &&
                (!CustomizationSection.IsBldEnv()) &&
                (mac.UserModified() == false))
            {
                // User can update Only the Top Macro 
                // (if not in build mode & macro not user modified)
                int pos = Macros.IndexOf(mac);
                // The copy is taken before UpdateRevision so it keeps the revision the original
                // had before the bump.
                Macro macro = new Macro(mac, this, true);

                // The original is bumped and then marked as a user version (1 here, since this
                // branch never runs in the build environment).
                mac.UpdateRevision();
                if (mac.CompatibilityRevision != null)
                    mac.CompatibilityRevision.SerializedUserVersion =
                        CustomizationSection.IsBldEnv() ? 0 : 1;
                

                // The copy is appended, so Macros ends up with both the pre-edit and the updated
                // revision.
                Macros.Add(macro);
            }
            else
                mac.UpdateRevision();

            return;
        }

        /// <summary>
        /// resets the MenuMacro to original (partner) contents for ClassA partners only
        /// deletes all userversion Macros from top and 
        /// resets to the topmost adskVersion.
        /// </summary>
        /// <!-- This routine is System Reserved -->
        public void ResetToDefault()
        {
            // ResetToDefault can be called only for ClassA Macros
            if (!isCitizenA())
                throw new System.InvalidOperationException(
                    "Cannot reset user MenuMacros to default.");

            // Walking backwards keeps the indexes of entries not yet visited valid while entries
            // are removed.
            int count = Macros.Count;
            for (int ind = (count - 1); ind >= 0; ind--)
            {
                Macro mac = Macros[ind];
                Revision ver = mac.Revision;
                // Only user revisions (UserVersion not 0) at or below the current major and minor
                // version are removed; shipped revisions and newer ones stay.
                if (((ver.MajorVersion < CustomizationSection.CurrMajorVer) ||
                     ((ver.MajorVersion == CustomizationSection.CurrMajorVer) &&
                      (ver.MinorVersion <= CustomizationSection.CurrMinorVer))) &&
                    (ver.UserVersion != 0))
                {
                    // Kill runs before removal so the macro can release its own state while it is
                    // still in the list.
                    mac.Kill();
                    Macros.Remove(ind);
                }
            }
            // Marked modified even if nothing was removed.
            SetIsModified();
        }

        /// <summary>
        /// Inner function to merge two Macros - is ment only for the use of Merge routine
        /// </summary>
        /// <param name="name">macro name</param>
        /// <param name="helpString">helpstring (statusline for menucontrols)</param>
        /// <param name="type">MacroType constant</param>
        /// <param name="smlImage">(Optional)LocalId or filename of the small image</param>
        /// <param name="lrgImage">(Optional)LocalId or filename of the large image</param>
        internal bool Merge(
            string name,
            string helpString,
            MacroType type,
            string smlImage,
            string lrgImage)
        {
            // Each field is filled only when empty on the top revision, so values already present
            // are never overwritten by the merge.
            if ((macro.Name == null) || (macro.Name.Length == 0))
            {
                if (name != null)
                    macro.Name = name;
            }

            // If macro has no help string, use the macro's
            if ((macro.HelpString == null) || (macro.HelpString.Length == 0))
            {
                // An empty help string is replaced even by a null argument.
                macro.HelpString = helpString;
            }

            // If macro has default type, use the given type
            if ((macro.type == MacroType.Any) && (type != MacroType.Any))
            {
                macro.type = type;
            }

            // If image is not set, use defined image
            if (Util.IsEmpty(macro.SmallImage)) macro.SmallImage = smlImage;
            // Null image arguments leave empty images empty.
            if (Util.IsEmpty(macro.LargeImage)) macro.LargeImage = lrgImage;

            return true;
        }

        /// <summary>
        /// Merge two MenuMacros
        /// </summary>
        /// <param name="newMac">MenuMacro to merge into "this" MenuMacro</param>
        /// <returns>True Iff the call was successful</returns>
        public bool Replace(MenuMacro newMac)
        {
            // Unlike Merge, every field is overwritten unconditionally, and the command is copied
            // as well; the UID and other revisions are left as they are.
            macro.Name = newMac.macro.Name;
            macro.Command = newMac.macro.Command;
            macro.HelpString = newMac.macro.HelpString;
            macro.type = newMac.macro.type;
            macro.SmallImage = newMac.macro.SmallImage;
            macro.LargeImage = newMac.macro.LargeImage;
            return true;
        }

        /// <summary>
        /// Every stored revision is renamed, not only the top one.
        /// </summary>
        internal void RenameMenuGroup(string oldGroupName, string newGroupName)
        {
            foreach (Macro mac in Macros)
            {
                mac.RenameMenuGroup(oldGroupName, newGroupName);
            }
        }

        /// <summary>
        /// Called by the Interface to indicate whether this MenuMacro definition
        /// is from ClassA or not
        /// </summary>
        /// <returns>Boolean value indicating the MenuMacro is from ClassA file</returns>
        public bool isCitizenA()
        {
            // Throws if Parent is null, e.g. for a MenuMacro created with the id-based
            // constructor.
            return Parent.IsClassA();
        }

        /// <summary>
        /// checks if the user has modified this macro or not
        /// </summary>
        /// <returns>true iff the topmost macro is user-modified</returns>
        public bool isModified()
        {
            // Only the top revision counts; a user revision buried below a higher shipped one
            // reports false.
            return macro.Revision.UserVersion > 0;
        }

        /// <summary>
        /// to check if ClassC Files or CustomizationSection inputs were given
        /// </summary>
        /// <returns>true iff everything is user source (ClassC)</returns>
        public bool isUserSource()
        {
            return !isCitizenA();
        }
        #endregion

        #region Internal Methods
        /// <summary>
        /// internal function to check consistency
        /// </summary>
        [Conditional("DEBUG")]
        internal void AssertConsistency()
        {
            foreach (Macro mac0 in Macros)
            {
                foreach (Macro mac1 in Macros)
                {
                }
            }
        }

        /// <summary>
        /// Called after deserialization, where Parent and Macros are not set by any constructor.
        /// </summary>
        internal override void PostProcess(ElementBase macGrp)
        {
            base.PostProcess((MacroGroup)macGrp);

            // A macro read with no Macro elements gets an empty list, but then the macro property
            // throws until one is added.
            if (Macros == null)
                Macros = new MacroCollection();

            //Load macros
            foreach (Macro mac in Macros) mac.PostProcess(this);
        }

        internal override string GetUIDPrefix()
        {
            // UIDs generated for menu macros start with "MM" followed by the user prefix.
            return "MM" + UserPrefix();
        }

        private void addProperties(IPropertyBag bag)
        {
            macro.addProperties(bag, true, false);

            // get the description for the ElementID property and add the ElementID property
            string description = String.Format( 
                LocalAPIResources.GetString("PROP_Description_UID"),
                LocalAPIResources.GetString("NAME_MenuMacro"));

            //  Disable the TextBox if ElementID already Set (only Non System will have way of setting it)
            bool disableElementIDTB = (isCitizenA() && 
                                       (!CustomizationSection.IsBldEnv())) ||
                                       (this.CustomizationSection.ReadOnly);

            bag.AddProperty(this, "ElementID",
                            LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), 
                            Util.PROP_CAT_Advanced, description, ElementID, disableElementIDTB);
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            // The Name row is bound to the top revision, so grid edits go to that Macro rather
            // than to this MenuMacro.
            bool readOnly = this.CustomizationSection.ReadOnly;

            // Views only need to know about the "top" Macro,
            // since we expect them to call "dupicateMe" when 
            // a user updates a Macro property
            // (See also the first parameter in addProperties below)

            // This macro name is only (readonly) for display purposes 
            // in property grid title if single selection only.
            bag.AddProperty(macro, "Name", 
                            LocalAPIResources.GetString("PROP_Name_Name"), typeof(string), 
                            Util.PROP_CAT_Macro, LocalAPIResources.GetString("PROP_Description_Macro_Name"),
                            macro.Name, readOnly);

            addProperties(bag);

            // Per-product availability rows appear only in the build environment and only when
            // diffs are loaded.
            if (CustomizationSection.IsQuadatorBldEnv() && this.CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification diff in this.CustomizationSection.mDiffs)
                {
                    // Each row is shown as true and tied to no property, so it is display only.
                    bag.AddProperty(this, "", diff.MenuGroupDisplayName, typeof(bool),
                                    Util.PROP_CAT_Internal,
                                    "Is this Menu Macro available in " + diff.MenuGroupName + " products?",
                                    true, "", PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Internal function to FindImages
        /// </summary>
        /// <param name="images"></param>
        internal void FindImages(StringCollection images)
        {
            // Images from every revision are gathered, not just the top one.
            foreach (Macro mac in Macros)
            {
                if (!Util.IsEmpty(mac.SmallImage) &&
                    Util.IsImagePath(mac.SmallImage) &&
                    !StringArrayUtilities.Contains(images, mac.SmallImage, true))
                {
                    // Case-insensitive lookup keeps paths that differ only in case from being
                    // added twice.
                    images.Add(mac.SmallImage);
                }

                if (!Util.IsEmpty(mac.LargeImage) &&
                    Util.IsImagePath(mac.LargeImage) &&
                    !StringArrayUtilities.Contains(images, mac.LargeImage, true))
                {
                    images.Add(mac.LargeImage);
                }
            }
        }
        #endregion
    }
    #endregion
}
