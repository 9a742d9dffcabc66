/*
 * Binds one macro, by element ID, to one key state (down or up) under a TemporaryOverride parent.
 * Changing MacroID pushes a revision update to the parent, and MenuMacroReference resolves the ID
 * through the customization section's UID table on each access. SerializedKeyState maps the state
 * to and from "up"/"down" text.
 */
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    // represent overrides_down or up
    [XmlType]
    public class OverrideItem : ElementBase, IReference
    {
        private OverrideKeyState m_keyState;
        private string m_macroID;

        internal OverrideItem() : base(null) { }
        public OverrideItem(string macroID, OverrideKeyState keyState, TemporaryOverride parent)
            : base(parent)
        {
            m_macroID = macroID;
            m_keyState = keyState;
            // Resolves the just-stored ID through the UID table reachable from the parent and
            // marks that macro as an override macro, so the ID must already resolve to a
            // MenuMacro.
            MenuMacroReference.macro.type = MacroType.Overrides;
        }

        [XmlAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public OverrideKeyState KeyState
        {
            get { return m_keyState; }
        }

        /// <summary>
        /// Any state or text other than the two known ones is written or read as down.
        /// </summary>
        internal string SerializedKeyState
        {
            get
            {
                switch (m_keyState)
                {
                    case OverrideKeyState.Up:
                        return "up";
                    case OverrideKeyState.Down:
                        return "down";
                    default:
                        return "down";
                }
            }
            set
            {
                switch (value)
                {
                    case "up": m_keyState = OverrideKeyState.Up; break;
                    case "down": m_keyState = OverrideKeyState.Down; break;
                    default: m_keyState = OverrideKeyState.Down; break;
                }
            }
        }

        [XmlIgnore]
        public TemporaryOverride Parent
        {
            get { return (TemporaryOverride)base.Parent; }
            set { base.Parent = value; }
        }

        public string MacroID {
            get { return m_macroID; }
            set {
                // Only a real change propagates a revision update.
                if (m_macroID != value)
                {
                    m_macroID = value;
                    UpdateRevision();
                }
            }
        }

        internal override void PostProcess(ElementBase par)
        {
            base.PostProcess((TemporaryOverride)par);
        }

        private void UpdateRevision() {
            // Without a parent the revision update is skipped.
            if (Parent != null) {
                Parent.UpdateRevision();
            }
        }
        
        //convinient accessor, just want a strongly typed return
        public MenuMacro MenuMacroReference
        {
            // Casts the table entry to MenuMacro, so an entry of another type throws
            // InvalidCastException.
            get { return (MenuMacro)CustomizationSection.UIDTable[MacroID]; }
        }
    }
}
