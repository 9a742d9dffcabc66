using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A key identifying a CUI control interface.
    /// 
    /// UID strings are unique within a single CUI module (.mnc) but not
    /// across a given customization -- i.e. document.  As such, the key
    /// contains the UID of the control plus the CUI module to which it
    /// belongs.
    /// </summary>
    public class UidPair
    {
        /// <summary>
        /// UidType is only stored; equality, hashing and ToString ignore it, so two pairs differing
        /// only in type compare equal.
        /// </summary>
        public enum ControlInterfaceType { NotSet, NotAControl, Toolbar, Ribbon, Dashboard }

        CustomizationSection m_cui;
        string m_uid;

        /// <summary>
        /// Constructor for specifying a (cui, uid) pair for a given control
        /// interface, specified by 'uid', that belongs to a given CUI module.
        /// For the purposes of this project, it is fine when the 'uid' does not 
        /// correspond to a control interface.
        /// </summary>
        public UidPair(CustomizationSection cui, string uid)
        {
            this.m_cui = cui;
            this.m_uid = uid;
            this.UidType = ControlInterfaceType.NotSet;
        }

        public UidPair(CustomizationSection cui, string uid, ControlInterfaceType t)
        {
            this.m_cui = cui;
            this.m_uid = uid;
            this.UidType = t;
        }

        /// <summary>
        /// The CUI module to which the UID belongs.
        /// </summary>
        public CustomizationSection Cui { get { return m_cui; } }
        /// <summary>
        /// A pair is a dummy when its section is a DummyCustomizationSection; dummy pairs compare
        /// by menu group name rather than by section reference.
        /// </summary>
        public bool IsDummy { get { return m_cui is DummyCustomizationSection; } }
        /// <summary>
        /// The UID of the control.
        /// </summary>
        public string Uid { get { return m_uid; } }
        public ControlInterfaceType UidType { get; private set; }

        public override string ToString()
        {
            return m_cui.MenuGroupName + ":" + m_uid;
        }

        /// <summary>
        /// The cast throws InvalidCastException when obj is not a UidPair, instead of returning
        /// false.
        /// </summary>
        public override bool Equals(object obj)
        {
            return this == (UidPair)obj;
        }

        /// <summary>
        /// Hashes only the UID, which stays consistent with both equality rules because equal pairs
        /// always have equal UIDs.
        /// </summary>
        public override int GetHashCode()
        {
            return m_uid == null ? 0 : m_uid.GetHashCode();
        }

        /// <summary>
        /// Two dummies match when their menu group names and UIDs match; any other pair, including
        /// a dummy against a real section, needs the same section object and the same UID.
        /// </summary>
        public static bool operator == (UidPair a, UidPair b)
        {
            if (Object.ReferenceEquals(a, b)) return true;
            if ((object)a == null || (object)b == null) return false;
            if (a.IsDummy && b.IsDummy)
            {
                return a.Cui.MenuGroupName == b.Cui.MenuGroupName &&
                    a.Uid == b.Uid;
            }
            return (a.Cui == b.Cui && a.Uid == b.Uid);
        }

        public static bool operator != (UidPair a, UidPair b)
        {
            return !(a == b);
        }
    }
}
