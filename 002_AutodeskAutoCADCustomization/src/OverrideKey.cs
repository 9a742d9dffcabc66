/*
 * Holds one temporary-override key as a hex scan-code string such as "0x2A", given directly or
 * built from a numeric scan code. Scancode parses that string back to a number, and the static
 * helpers classify scan codes. GetKeyNameString asks Windows (user32 GetKeyNameText) for the key's
 * name, which ToString turns into the display text. Equals and GetHashCode use only the code
 * string, compared case-sensitively, while the shift checks ignore case.
 */
using System;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    [XmlType]
    internal class OverrideKey
    {
        [XmlAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Code
        {
            get
            {
                return m_code;
            }
        }

        private string m_code;

        public OverrideKey(string code)
        {
            m_code = code;
        }

        #region retrieve_Full_key_name
        [DllImport("user32.dll")]
        private static extern Int32 GetKeyNameText(IntPtr lParam, [Out] StringBuilder lpString, Int32 nSize);

        [DllImport("user32.dll")]
        private static extern Int32 GetKeyboardLayoutName(StringBuilder pwszKLID);

        public OverrideKey(uint scancode)
        {
            // Upper-case hex without padding: 0x2a becomes "0x2A", the form the shift checks
            // compare against.
            m_code = "0x" + scancode.ToString("X");
        }

        static internal bool isFunctionKey(uint scanCode)
        {
            // Scan codes 0x3B through 0x44 plus 0x57 and 0x58.
            if (scanCode >= 0x3b && scanCode <= 0x44 || scanCode == 0x57 || scanCode == 0x58)
                return true;
            return false;

        }
        /// <summary>
        /// Numeric counterpart of the instance isShiftKey, used by ToString.
        /// </summary>
        static private bool isShiftKey(uint scanCode)
        {
            if (scanCode == 0x2a || scanCode == 0x36)
                return true;
            return false;
        }

        /// <summary>
        /// Check whether the current key is left shift key.
        /// </summary>
        public bool isLeftShiftKey()
        {
            // Case-insensitive, so a code stored as "0x2a" also counts.
            bool isLeftShiftKey = 0 == string.Compare("0x2A", Code, true);
            return isLeftShiftKey;
        }

        /// <summary>
        /// Check whether the current key is right shift key.
        /// </summary>
        public bool isRightShiftKey()
        {
            Boolean isRightShiftKey = 0 == string.Compare("0x36", Code, true);
            return isRightShiftKey;
        }

        /// <summary>
        /// Check whether the current key is a shift key.
        /// </summary>
        public bool isShiftKey()
        {
            return isLeftShiftKey() || isRightShiftKey();
        }

        public uint Scancode
        {
            get
            {
                // Every "0x" is removed and the rest is parsed as hex: "0x36" gives 54; an empty
                // remainder gives 0.
                string hexCode = Code.Replace("0x", "");
                uint scancode = (0 < hexCode.Length) ? UInt32.Parse(hexCode, System.Globalization.NumberStyles.AllowHexSpecifier) : 0;
                return scancode;
            }
        }

        public static bool IsNumPadKey(uint scancode)
        {
            if (scancode == 0x47 || scancode == 0x48 || scancode == 0x49 || scancode == 0x4B || scancode == 0x4C || scancode == 0x4D || scancode == 0x4F || scancode == 0x50 || scancode == 0x51 || scancode == 0x52 || scancode == 0x53)
            return true;
            return false;
        }

        static internal string GetNumPadKeyName(string name)
        {
            // Replaces every space with "PAD" and upper-cases the result, e.g. "x 1" becomes
            // "XPAD1".
            return name.Replace(" ", "PAD").ToUpper();
        }

        public static bool IsKeyPad(uint scancode)
        {
            // The 0x100 bit must be set; it is stripped, 0x4C is excluded, and the rest must be in
            // the IsNumPadKey list. So 0x148 is true, while 0x48 and 0x14C are false.
            long keyCode = scancode & ~0x100L;
            bool extended_key = ((scancode) & (0x100)) == (0x100);
            bool not_key_pad_five = keyCode != 0x4C;

            return extended_key && not_key_pad_five && IsNumPadKey((uint)keyCode);
        }

        public static string GetKeyNameString(uint scancode)
        {
            StringBuilder fullTextKeyname = new StringBuilder(50);
            // Shifting by 16 puts the scan code in bits 16 to 23 and the 0x100 flag in bit 24,
            // where GetKeyNameText reads them from lParam; names longer than the 50-character
            // buffer are cut.
            Int32 ret = GetKeyNameText(new IntPtr(scancode << 16), fullTextKeyname, fullTextKeyname.Capacity); ;
            string fullTextUpper = fullTextKeyname.ToString().ToUpper();

            // Single-character names, function keys and flagged keypad keys return the Windows
            // name as is, scan code 0x1 gets a fixed name, unflagged numpad codes get the PAD
            // form, and anything else falls through to an empty string.
            if (1 == fullTextUpper.Length || isFunctionKey(scancode) || IsKeyPad(scancode))
            {
                return fullTextUpper;
            }
            else if (scancode == 0x1)
            {
                return "ESCAPE";
            }
            else if (IsNumPadKey(scancode))
            {
                return GetNumPadKeyName(fullTextUpper);
            }
            else if (0 == string.Compare(fullTextUpper, "ZIRKUMFLEX"))
            {
                // GetKeyNameText should not return zirkumflex, special case:
                ret = GetKeyboardLayoutName(fullTextKeyname);
                // "^" is returned only when the layout call succeeds and returns that exact layout
                // name; otherwise the result is empty.
                if (0 != ret && 0 == string.Compare("00000407", fullTextKeyname.ToString()))
                    return "^";
            }
            return string.Empty;
        }

        /// <summary>
        /// An empty code or scan code 0 gives "", either shift scan code gives the SHIFT
        /// description alone, function keys give their name alone, and every other key is shown as
        /// the SHIFT description, "+", and the key name.
        /// </summary>
        public override string ToString()
        {
            string keyname = "";
            if (null != Code && 0 < Code.Length)
            {
                uint scancode = Scancode;
                if (0 == scancode) 
                    keyname = "";
                else if (isShiftKey(scancode)) 
                    keyname = EnumDescConverter.GetEnumDescription(typeof(AcceleratorKey), AcceleratorKey.SHIFT);
                else
                {
                    string full = GetKeyNameString(scancode);
                    keyname = isFunctionKey(scancode) ? full : EnumDescConverter.GetEnumDescription(typeof(AcceleratorKey), AcceleratorKey.SHIFT) + "+" + full;
                }
            }
            return keyname;
        }

        public override bool Equals(object obj)
        {
            OverrideKey ok = obj as OverrideKey;
            if (ok == null)
            {
                return false;
            }
            // String equality is case-sensitive, so "0x2a" and "0x2A" are different keys here even
            // though both count as left shift.
            return Code == ok.Code;
        }

        public override int GetHashCode()
        {
            return Code.GetHashCode();
        }

        #endregion
    }
}
