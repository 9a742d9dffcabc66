/*
 * Holds a shortcut type and status pair and tests other pairs against it, with All acting as a
 * wildcard on the receiving filter.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    public class ShortcutsFilter
    {
        private ShortcutsGroup.Type m_type;
        private ShortcutsGroup.Status m_status;
        public ShortcutsFilter(ShortcutsFilter source) {
            m_type = source.m_type;
            m_status = source.m_status;
        }
        public ShortcutsFilter(ShortcutsGroup.Type type, ShortcutsGroup.Status status) {
            m_type = type;
            m_status = status;
        }
        public ShortcutsGroup.Type Type {
            get {
                return m_type;
            }
        }
        public ShortcutsGroup.Status Status {
            get {
                return m_status;
            }
            set {
                m_status = value;
            }
        }
        /// <summary>
        /// The wildcard works one way: a filter with All status matches an Active one, but an
        /// Active filter does not match one with All status.
        /// </summary>
        public bool Matches(ShortcutsFilter other) {
            return ((m_status == other.m_status) || (ShortcutsGroup.Status.All == m_status))
                && ((m_type == other.m_type) || (ShortcutsGroup.Type.All == m_type));
        }
    }

}
