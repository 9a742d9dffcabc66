/*
 * Represents one keyboard shortcut as a modifier enum value plus either a single accelerator
 * character or a longer virtual key name such as "F1", written to XML as attributes. String forms
 * like "CTRL+F1" are split on '+': FindModifierKey turns the modifier tokens into one combined
 * AcceleratorKey, and the last token becomes the key. ToString rebuilds the display text from the
 * modifier's enum description and the stored key. ParseKeyCode and IsValidKey turn the same
 * strings into numeric modifier and key codes through KeyClassifier for validation.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    [System.Xml.Serialization.XmlType]
    class AcceleratorKeyCombo
    {
        [System.Xml.Serialization.XmlAttribute]
        public AcceleratorKey ModifierKey
        {
            get { return m_accKey; }
            set { if (m_accKey != value) m_accKey = value; }
        }
        [System.Xml.Serialization.XmlAttribute]
        public string AcceleratorCharacter { get { return m_accelChar; } }
        [System.Xml.Serialization.XmlAttribute]
        public string VirtualCharacter { get { return m_virtualChar; } }
        [System.Xml.Serialization.XmlAttribute]
        public Boolean bUseVirtual { get { return (m_virtualChar != null); } }

        public override bool Equals(Object obj)
        {
            AcceleratorKeyCombo other = obj as AcceleratorKeyCombo;
            if (other == null)
            {
                return false;
            }
            // A combo holding "F" as a virtual name never equals one holding "F" as an accelerator
            // character, because each field is compared separately.
            return m_accelChar == other.m_accelChar && m_accKey == other.m_accKey && m_virtualChar == other.m_virtualChar;
        }

        public override int GetHashCode()
        {
            // Combines the same fields that Equals compares.
            int hash = m_accKey.GetHashCode();
            // Multiplying by 31 before each add makes field order matter, and a null string
            // contributes 0 instead of throwing.
            hash = hash * 31 + (m_accelChar == null ? 0 : m_accelChar.GetHashCode());
            hash = hash * 31 + (m_virtualChar == null ? 0 : m_virtualChar.GetHashCode());
            return hash;
        }

        public AcceleratorKeyCombo(AcceleratorKey modifierKey, string acceleratorCharacter, string virtualCharacter)
        {
            m_accKey = modifierKey;
            m_accelChar = acceleratorCharacter;
            m_virtualChar = virtualCharacter;
        }

        /// <summary>
        /// The modifier comes from FindModifierKey over the whole string and the key from the last
        /// '+'-separated part. For "CTRL+F1" the key part "F1" has two characters and is stored as
        /// a virtual name; for "CTRL+L" the single "L" becomes the accelerator character. An empty
        /// last part also lands in the accelerator character.
        /// </summary>
        public AcceleratorKeyCombo(string keyString)
        {
            // note:  modifiers are in the form CTRL+L or L+CTRL, but order doesn't matter

            string s = keyString;
            char[] delim = { '+' };
            string[] parts = s.Split(delim);
            int len = parts.Length;
            int lastItem = len - 1;

            m_accKey = FindModifierKey(keyString);

            string keyPart = parts[lastItem].Trim();
            if (1 < keyPart.Length)
                m_virtualChar = keyPart;
            else
                m_accelChar = keyPart;
        }

        /// <summary>
        /// Exactly one key field is set, chosen by useVirtual, and the other stays null, which is
        /// what bUseVirtual reads.
        /// </summary>
        public AcceleratorKeyCombo(string modifierKey, string key, bool useVirtual)
        {
            if (null == modifierKey || 0 == modifierKey.Length)
                m_accKey = AcceleratorKey.NONE;
            else
                m_accKey = FindModifierKey(modifierKey);

            if (useVirtual)
                m_virtualChar = key;
            else
                m_accelChar = key;
        }

        public AcceleratorKeyCombo(AcceleratorKeyCombo keyCombo)
        {
            // A null source yields an empty accelerator character, no virtual key and modifier
            // NONE.
            if (null == keyCombo)
            {
                m_accelChar = "";
                m_virtualChar = null;
                m_accKey = AcceleratorKey.NONE;
            }
            else
            {
                m_accelChar = keyCombo.AcceleratorCharacter;
                m_virtualChar = keyCombo.VirtualCharacter;
                m_accKey = keyCombo.ModifierKey;
            }
        }

        public override String ToString() 
        {
            string sModifierString = ((AcceleratorKey.NONE == ModifierKey) ? "" : EnumDescConverter.GetEnumDescription(typeof(AcceleratorKey), ModifierKey));
            string kvString = bUseVirtual ? VirtualCharacter : AcceleratorCharacter;
            // The '+' is inserted only when both the modifier text and the key text are non-empty,
            // so modifier NONE with accelerator "L" prints just "L".
            string plus = (null != sModifierString && 0 < sModifierString.Length && null != kvString && 0 < kvString.Length) ? "+" : "";
            return sModifierString + plus + kvString; // ctrl+f, etc.
        }

        /// <summary>
        /// Upper-cases the input, splits it on '+', and accepts each modifier token either as its
        /// enum name or as its localized resource text. Found modifiers are appended in the fixed
        /// order SHIFT, CTRL, ALT and the result is matched against enum member names: "alt+ctrl+x"
        /// builds "CTRLALT" and returns AcceleratorKey.CTRLALT. If no token matches, or no member
        /// has the built name, the result is NONE.
        /// </summary>
        internal static AcceleratorKey FindModifierKey(String keyIn)
        {
            if (Util.IsEmpty(keyIn))
                return AcceleratorKey.NONE;

            String keystg = "";
            keyIn = keyIn.ToUpper();

            char[] seps = { '+' };
            string[] keyStrings = keyIn.Split(seps);

            if (StringArrayUtilities.Contains(keyStrings, AcceleratorKey.SHIFT.ToString(), true) 
                // compare human friendlier string for the modifier keys as well
                ||
                StringArrayUtilities.Contains(keyStrings, LocalAPIResources.GetString("JT_Key_Shift"), true))
                keystg += "SHIFT";
            if (StringArrayUtilities.Contains(keyStrings, AcceleratorKey.CTRL.ToString(), true) 
                // compare human friendlier string for the modifier keys as well
                || 
                StringArrayUtilities.Contains(keyStrings, LocalAPIResources.GetString("JT_Key_Ctrl"), true))
                keystg += "CTRL";
            if (StringArrayUtilities.Contains(keyStrings, AcceleratorKey.ALT.ToString(), true) 
                // compare human friendlier string for the modifier keys as well
                || 
                StringArrayUtilities.Contains(keyStrings, LocalAPIResources.GetString("JT_Key_Alt"), true))
                keystg += "ALT";

            if (0 < keystg.Length)
            {
                foreach (Enum e in System.Enum.GetValues(typeof(AcceleratorKey)))
                {
                    if (e.ToString() == keystg)
                        return (AcceleratorKey)e;
                }
            }
            return AcceleratorKey.NONE;
        }

        /// <summary>
        /// Both ref outputs are overwritten even when parsing fails; the result is true only when
        /// the last '+'-separated part converts to a non-zero key code.
        /// </summary>
        internal static bool ParseKeyCode(string keys, ref uint modifierCode, ref uint keyCode)
        {
            bool bControl = false;
            bool bShift = false;
            bool bAlt = false;

            AcceleratorKey mdKey = AcceleratorKey.NONE;
            string[] stringParts;
            int len, lastItem;

            string s = keys;
            char[] delim = { '+' };
            stringParts = s.Split(delim);
            len = stringParts.Length;
            lastItem = len - 1;

            mdKey = FindModifierKey(keys);
            string keyPart = stringParts[lastItem].Trim();

            // Each flag is true for every combined enum value containing that modifier, so
            // SHIFTCTRLALT sets all three.
            bControl = (mdKey == AcceleratorKey.CTRL || mdKey == AcceleratorKey.CTRLALT || mdKey == AcceleratorKey.SHIFTCTRL || mdKey == AcceleratorKey.SHIFTCTRLALT);
            bShift = (mdKey == AcceleratorKey.SHIFT || mdKey == AcceleratorKey.SHIFTALT || mdKey == AcceleratorKey.SHIFTCTRL || mdKey == AcceleratorKey.SHIFTCTRLALT);
            bAlt = (mdKey == AcceleratorKey.ALT || mdKey == AcceleratorKey.CTRLALT || mdKey == AcceleratorKey.SHIFTALT || mdKey == AcceleratorKey.SHIFTCTRLALT);

            // Each modifier sets its own bit and the bits combine by OR: CTRL plus SHIFT gives
            // 0x00030000.
            modifierCode = 0;
            if (bControl) modifierCode |= 0x00020000;
            if (bAlt) modifierCode |= 0x00040000;
            if (bShift) modifierCode |= 0x00010000;

            keyCode = 0;
            keyCode = KeyClassifier.ConvertOneKeyCode(keyPart);
            return (0 != keyCode);
        }

        static internal bool IsValidKey(string keys)
        {
            uint modifierCode = 0;
            uint aKey = 0;
            if (!ParseKeyCode(keys, ref modifierCode, ref aKey))
                return false; // no valid key code at all

            // The key code is merged with the modifier bits, so KeyClassifier judges the whole
            // combination rather than the key alone.
            return KeyClassifier.isValidAcceleratorKey(aKey | modifierCode);
        }

        /// <summary>
        /// Combined modifier value; NONE when the combo has no modifier.
        /// </summary>
        private AcceleratorKey m_accKey;
        private string m_accelChar; // regular key 
        private string m_virtualChar; // virtual key in human form "F1"
    }
}
