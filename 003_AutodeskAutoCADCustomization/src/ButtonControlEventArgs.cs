/*
 * Carries one ButtonControl action to OnEvent subscribers. It holds the action, the selected
 * resource id, the macro and resolver recorded by SetCurrent, and whether small and large images
 * are wanted. All values are fixed at construction and read-only afterwards.
 */
using System;

namespace Autodesk.AutoCAD.Customization {
    public delegate void ButtonControlEventHandler(object sender, ButtonControlEventArgs e);

    public class ButtonControlEventArgs : EventArgs {
        private ButtonControlAction m_action;
        private String m_resourceId;
        private CustomizationSection m_resolver;
        private object m_macro;
        private bool m_smallSelected;
        private bool m_largeSelected;

        public ButtonControlEventArgs(ButtonControlAction action, string resourceId, object macro, CustomizationSection resolver, bool smallSelected, bool largeSelected) {
            m_action = action;
            m_resourceId = resourceId;
            m_resolver = resolver;
            m_macro = macro;
            m_smallSelected = smallSelected;
            m_largeSelected = largeSelected;
        }

        public ButtonControlAction Action { get { return m_action; } }

        public String ResourceId { get { return m_resourceId; } }

        public CustomizationSection Resolver { get { return m_resolver; } }

        public object Macro { get { return m_macro; } }

        public bool SmallSelected { get { return m_smallSelected; } }

        public bool LargeSelected { get { return m_largeSelected; } }

        /// <summary>
        /// Gives a short debug form such as EditButton[id]; the bracketed part is empty when
        /// nothing was selected.
        /// </summary>
        public override string ToString() {
            return m_action.ToString() + "[" + m_resourceId + "]";
        }
    }
}
