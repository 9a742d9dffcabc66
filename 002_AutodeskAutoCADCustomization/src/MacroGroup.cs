#region Namespaces
using System;
using System.Xml.Serialization;
using Autodesk.AutoCAD.Runtime;
#endregion

namespace Autodesk.AutoCAD.Customization
{
    #region Class MacroGroup
    /// <summary>
    /// Groups MenuMacros inside a MenuGroup; Citizen "A" marks the group as ClassA, which makes its
    /// macros read-only in several places.
    /// </summary>
    [XmlType()]
    public class MacroGroup : ElementBase
    {
        [XmlElement("MenuMacro", typeof(MenuMacro))]
        public MenuMacroCollection MenuMacros;

        #region Private Members
        private string _name;
        #endregion

        #region Attributes
        [XmlAttribute()]
        private string m_citizen;
        #endregion

        #region Constructor
        /// <summary>
        /// Base constructor for serialization
        /// </summary>       
        internal MacroGroup() : base(null) { }

        public MacroGroup(string name, MenuGroup parent)
            : this(name, false, parent) { }

        internal MacroGroup(string name, bool classA, MenuGroup parent)
            : base(parent)
        {
            // A null name falls back to the user macro group name.
            if (name == null)
                Name = CustWrap.UserMacroGrp;
            else
                Name = name;

            if (classA)
                Citizen = "A";

            MenuMacros = new MenuMacroCollection();
            // The group adds itself to the parent's collection, so Parent must be non-null.
            Parent.MacroGroups.Add(this);
        }
        #endregion

        #region Public Properties
        [XmlAttribute(DataType = "ID")]
        public String Name
        {
            get { return _name; }
            set { _name = value; }
        }

        internal String Citizen
        {
            get { return m_citizen; }
            set { m_citizen = value; }
        }

        [XmlIgnore()]
        public new MenuGroup Parent
        {
            get { return (MenuGroup)base.Parent; }
            set { base.Parent = value; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// A change anywhere in the group is recorded only as a MacroGroups change on the parent
        /// MenuGroup; without a parent it is dropped.
        /// </summary>
        public override void SetIsModified()
        {
            if (Parent != null)
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.MacroGroups);
        }

        /// <summary>
        /// Add a menu macro to Macro Group
        /// </summary>
        /// <param name="menuMac">The MenuMacro to be added</param>
        public void AddMacro(MenuMacro menuMac)
        {
            // MenuMacros can be null on a group made by the serialization constructor before
            // PostProcess.
            if (MenuMacros == null)
                MenuMacros = new MenuMacroCollection();
            MenuMacros.Add(menuMac);
            // Re-parents the macro, so a macro moved between groups still also remains in its old
            // group's list.
            menuMac.Parent = this;
        }

        /// <summary>
        /// Creates a copy of the given menu macro
        /// </summary>
        /// <param name="name">Name of the menu macro</param>
        /// <param name="command">Command </param>
        /// <param name="tag">Tag (Unique ID)</param>
        /// <returns>Reference to the newly created menu macro</returns>
        public MenuMacro CreateMenuMacro(string name, string command, string tag)
        {
            return CreateMenuMacro(name, command, tag, null, MacroType.Any, null, null, null);
        }

        /// <summary>
        /// Creates a copy of the given menu macro
        /// </summary>
        /// <param name="name">Name of the menu macro</param>
        /// <param name="command">Command </param>
        /// <param name="tag">Tag (Unique ID)</param>
        /// <param name="help">Helpstring (statusline)</param>
        /// <param name="macroType">MacroType</param>
        /// <param name="smallImage">Small Image</param>
        /// <param name="largeImage">Large Image</param>
        /// <param name="labelId">LabelID</param>
        /// <returns>Reference to the newly created menu macro</returns>
        public MenuMacro CreateMenuMacro(
            string name,
            string command,
            string tag,
            string help,
            MacroType macroType,
            string smallImage,
            string largeImage,
            string labelId)
        {
            // The MenuMacro constructor registers itself with this group, so no separate AddMacro
            // call is needed.
            return new MenuMacro(this, name, command, tag, help, macroType,
                                 smallImage, largeImage, labelId);
        }

        public bool IsClassA()
        {
            // Only the exact value "A" counts; any other value or null means a user group.
            if (Citizen != null && Citizen == "A")
                return true;
            else
                return false;
        }
        #endregion

        #region Internal Methods
        /// <summary>
        /// Fills in an empty MenuMacros list and then post-processes each macro with this group as
        /// its parent.
        /// </summary>
        internal override void PostProcess(ElementBase mg)
        {
            base.PostProcess((MenuGroup)mg);

            if (MenuMacros == null)
                MenuMacros = new MenuMacroCollection();

            // Load MenuMacros
            foreach (MenuMacro mm in MenuMacros)
                mm.PostProcess(this);
        }
        #endregion
    }
    #endregion
}
