using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Collections;


namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for KeyClassifier.
	/// </summary>
	public class KeyClassifier
	{
		[DllImport("user32.dll")]
		static extern ushort GetKeyState(int nVirtKey);

		[DllImport("user32.dll")]
		static extern uint MapVirtualKey(
			uint uCode,    // virtual-key code or scan code
			uint uMapType   // translation to perform
			);

		const int VK_CAPITAL	= 0x14;
		const int VK_NUMLOCK	= 0x90;

		// The encoded forms are those used in private key data.
		// The text forms are those used in the xui files.

		private static string m_kAlt = null;
		/// <summary>
		/// The modifier names are localized resource strings, loaded on first use. They serve both
		/// as display text and as the exact text that ParseOverrideKeyString compares against.
		/// </summary>
		private static string kAlt { get {if (m_kAlt == null) init_constants();  return m_kAlt;} }
		private static string m_kCtrl = null;
		private static string kCtrl { get {if (m_kCtrl == null) init_constants();  return m_kCtrl;} }
		private static string m_kShift = null;
 		private static string kShift { get {if (m_kShift == null) init_constants();  return m_kShift;} }

		private static void init_constants() {
			// All three are assigned together, so checking one of them shows whether
			// initialization has happened.
			if (m_kAlt == null) { // one test is sufficient.
				m_kAlt = LocalAPIResources.GetString("JT_Key_Alt");
				m_kCtrl = LocalAPIResources.GetString("JT_Key_Ctrl");
				m_kShift =LocalAPIResources.GetString("JT_Key_Shift");
			}
		}

		private static bool isCapsLockDown() { 
            // Any nonzero state counts, so a lock that is toggled on reads as down even when the
            // key is not held.
            return 0 != (GetKeyState(VK_CAPITAL) & 0xffff);
		}

		private static bool isNumLockDown() {
            return 0 != (GetKeyState(VK_NUMLOCK) & 0xffff);
		}

		////
		// Classifier methods
		private static bool isAlpha(Keys key) {
		// control-characters aren't chars in the normal sense, so don't worry about them.
		return (Keys.A == key) || (Keys.B == key) || (Keys.C == key) || (Keys.D == key)
				|| (Keys.E == key) || (Keys.F == key) || (Keys.G == key) || (Keys.H == key)
				|| (Keys.I == key) || (Keys.J == key) || (Keys.K == key) || (Keys.L == key)
				|| (Keys.M == key) || (Keys.N == key) || (Keys.O == key) || (Keys.P == key)
				|| (Keys.Q == key) || (Keys.R == key) || (Keys.S == key) || (Keys.T == key)
				|| (Keys.U == key) || (Keys.V == key) || (Keys.W == key) || (Keys.X == key)
				|| (Keys.Y == key) || (Keys.Z == key) ;
		}

		private static bool isDigit(Keys key) {
		return (Keys.D0 == key) || (Keys.D1 == key) || (Keys.D2 == key) || (Keys.D3 == key)
				|| (Keys.D4 == key) || (Keys.D5 == key) || (Keys.D6 == key) || (Keys.D7 == key)
				|| (Keys.D8 == key) || (Keys.D9 == key) ;
		}

		private static bool isPunct(Keys key) {
			// punctuation depends on what language keyboard you bought.
			
		bool isPunct = (Keys.OemBackslash == key) || (Keys.OemCloseBrackets == key) 
			|| (Keys.Oemcomma == key) || (Keys.OemMinus == key) || (Keys.OemOpenBrackets == key) 
			|| (Keys.OemPeriod == key) || (Keys.OemPipe == key) || (Keys.Oemplus == key) 
			|| (Keys.OemQuestion == key) || (Keys.OemQuotes == key) || (Keys.OemSemicolon == key)
			|| (Keys.Oemtilde == key);
		return isPunct;
		}

		private static bool isKeyPad(Keys key) {
		// arrows on keypad
		bool isKeyPad = (Keys.End == key) || (Keys.Home == key) 
			|| (Keys.Down == key) || (Keys.Left == key) || (Keys.Right == key) || (Keys.Up == key) 
			|| (Keys.Prior == key) || (Keys.Next == key) || (Keys.Delete == key) || (Keys.Insert == key);
		return isKeyPad;
		}

		/// <returns>Indicates if the key is on the key pad.</returns>
		private static bool isNumPadKey(Keys key) {
		bool isNumPadKey = (Keys.NumPad0 == key) || (Keys.NumPad1 == key) || (Keys.NumPad2 == key) 
			|| (Keys.NumPad3 == key) || (Keys.NumPad4 == key) || (Keys.NumPad5 == key) 
			|| (Keys.NumPad6 == key) || (Keys.NumPad7 == key) || (Keys.NumPad8 == key) 
			|| (Keys.NumPad9 == key) ;
		return isNumPadKey;
		}

		private static bool isFunctionKey(Keys key) {
		return (Keys.F1 == key) || (Keys.F2 == key) || (Keys.F3 == key) || (Keys.F4 == key)
			|| (Keys.F5 == key) || (Keys.F6 == key) || (Keys.F7 == key) || (Keys.F8 == key)
			|| (Keys.F9 == key) || (Keys.F10 == key)|| (Keys.F11 == key)|| (Keys.F12 == key) ;
		}

		private static bool isAlphaDigit(Keys key) {	// save a function call for a common case.
			return isAlpha(key) || isDigit(key);
		}

		private static bool isAlphaDigitFunction(Keys key) {	// save a function call for a common case.
			return isAlphaDigit(key) || isFunctionKey(key);
		}

		private static bool isAlphaDigitPunct(Keys key) { // save a function call for a common case.
			return isAlphaDigit(key) || isPunct(key) || isNumPadKey(key);
		}

		private static bool isNakedModifier(Keys key) {
			return (Keys.ControlKey == key) || (Keys.Menu == key) || (Keys.ShiftKey == key) ;
		}

		private static bool isKeyPressed(Keys combination, Keys key) {
			// True only when every bit of key is set in combination, so a multi-bit flag needs all
			// of its bits.
			return (key == (combination & key));
		}

		private static bool isShiftPressed(Keys key) {
			// Only the Shift flag in key counts; the Caps Lock state does not change the result.
			return isKeyPressed(key, Keys.Shift);
		}

		private static bool isCtrlPressed(Keys key) {
			return isKeyPressed(key, Keys.Control);
		}

		private static bool isAltPressed(Keys key) {
			return isKeyPressed(key, Keys.Alt);
		}

		private static bool isShiftAlone(Keys key) {
			return isShiftPressed(key) && !isCtrlPressed(key) && !isAltPressed(key);
		}

		private static bool isValidAcceleratorKey(KeyEventArgs e) {
		// the accelerator keys that we will pass to the filter and translators
		bool isValidKeyState = isFunctionKey(e.KeyData & ~Keys.Shift)  // func is OK w/ anything
				|| isKeyPressed(e.Modifiers, Keys.Control) && isAlphaDigitFunction(e.KeyCode) // make sure upper case works
				|| e.Modifiers == Keys.Shift && isAlphaDigitFunction(e.KeyCode)
				|| isCtrlPressed(e.KeyData) && isKeyPad(e.KeyCode) //	numPadDigit(e.keyData) would check 'numLock'
				|| isNumPadKey(e.KeyCode)
				|| e.KeyCode == Keys.Escape; // only permit the escape key

		return isValidKeyState;
		}

		internal static bool isValidAcceleratorKey(uint combineCode) {
			uint keyCode = combineCode;
			// Zero means no key assigned and is never a valid accelerator.
			if (0 == keyCode) return false;
			KeyEventArgs ev = new KeyEventArgs( (Keys)keyCode );
			bool isValidKeyState   = isValidAcceleratorKey(ev);
			// Passing the positive rules is not enough; the fixed reserved combinations in
			// isInvalidKey are always rejected.
			return isValidKeyState && !isInvalidKey(ev.KeyData);
		}

        private static bool isValidOverrideKey(KeyEventArgs e)
        {
		// the accelerator keys that we will pass to the filter and translators
			bool isValidKeyState = (Keys.None == e.KeyData)
                || isFunctionKey(e.KeyData) // Function F1 - F12
			    || ( isShiftAlone(e.Modifiers) && ( isAlphaDigitPunct(e.KeyCode)
                || e.KeyCode == Keys.ShiftKey ) )
                //We want to allow people to just hit shift to try to define an overide"
				;

			return isValidKeyState; 
		}

		internal static bool isValidOverrideKey(uint code) {
			KeyEventArgs ev = new KeyEventArgs( (Keys)code );
			bool isValidKeyState   = isValidOverrideKey(ev);
			return isValidKeyState && !isInvalidKey(ev.KeyData);
		}

		/// <summary>
		/// Exact matches only. For example, Ctrl+F4 is rejected, but Ctrl+Shift+F4 is not caught
		/// here.
		/// </summary>
		private static bool isInvalidKey(Keys keys) {
		// these are disallowed for accelerators and menu macros (only accelerators are checked).
		// these can occur with is*/AltPressed() and key.
		return ((Keys.F4 | Keys.Alt) == keys) || ((Keys.F1 | Keys.Control) == keys) || ((Keys.F4 | Keys.Control) == keys)
			|| ((Keys.F6 | Keys.Control) == keys) || ((Keys.F10 | Keys.Control) == keys) || ((Keys.Delete | Keys.Control | Keys.Alt) == keys) 
			|| ((Keys.Return | Keys.Shift) == keys) || ((Keys.Capital | Keys.Shift) == keys) || ((Keys.LWin | Keys.Shift) == keys)
			|| ((Keys.RWin | Keys.Shift) == keys) || ((Keys.Scroll | Keys.Shift) == keys) || ((Keys.Pause | Keys.Shift) == keys)
			|| ((Keys.Insert | Keys.Shift) == keys) || ((Keys.Prior | Keys.Shift) == keys) || ((Keys.Next | Keys.Shift) == keys)
			|| ((Keys.NumLock | Keys.Shift) == keys) || ((Keys.Apps | Keys.Shift) == keys) || ((Keys.Back | Keys.Shift) == keys) ;
		}

		private static bool requiresControlKey(Keys key) {
			return isKeyPad(key);
		}

		// encode a key that will be part of at least one modifier.
		private static string convertNakedKey(Keys key, ref uint scancode) {

			// Map type 0 converts the virtual-key code into a scan code.
			scancode = MapVirtualKey((uint) key, 0);
			// Navigation keys get the 0x100 flag so they are named as the extended keys, not their
			// numeric-keypad twins. AddCodeToTable must apply the same flag for lookups to agree.
			if (isKeyPad(key)) {scancode |= 0x100;}
			string keyText = OverrideKey.GetKeyNameString(scancode);

			return keyText;
		}

		private static bool isValidKey(KeyEventArgs e, bool bForAccelerator) {
			// check through accelerators or overrides (menu, menu macro, keyboard macro)
			return bForAccelerator ? isValidAcceleratorKey(e) : isValidOverrideKey(e);
		}

		/// <summary>
		/// Returns the display text for a key combination, or an empty string when it cannot be
		/// assigned. scancode receives the scan code of the non-modifier key.
		/// </summary>
		internal static string convertKey(Keys key, bool bForAccelerator, ref uint scancode) {
            uint keyData = (uint)key;
			// The low 16 bits hold the key code; the modifier flags sit above them.
			Keys onlyKey = (Keys)(keyData & 0xffff);

			// Backspace and Delete mean "clear the assignment": an empty text and a zero scan
			// code.
			if ((key == Keys.Back) || (key == Keys.Delete)) {
				scancode = 0;
				return string.Empty;
			}

			if (isNakedModifier(onlyKey)) {  
				// A bare modifier is accepted only as a Shift-only override. Every other bare
				// modifier gives an empty string.
				if (!bForAccelerator && isShiftAlone(key))
                {
					scancode = 42;
					return kShift;
				}
				return string.Empty;
			}
           
			// disallow unnecessary characters ==> assumes the control key is pressed
			if (requiresControlKey(onlyKey) && ((key & Keys.Control) == 0)) {return string.Empty;}

			// must be an existing key and not merely some keydown occurring over an edit item.
			if (!bForAccelerator) {
				// For overrides, a function key must be pressed with no modifier at all.
				if (isFunctionKey(onlyKey)) {
					if (key != onlyKey) {return string.Empty;}
				} 
				else if (!isNumPadKey(key) && !isShiftAlone(key)) {
					return string.Empty;
				}
			}
            string keyText = convertNakedKey(onlyKey, ref scancode);
			if (0 < keyText.Length) {
				// Modifiers are always written in the order Ctrl, Shift, Alt. For example, Ctrl,
				// Shift and K give kCtrl+"+"+kShift+"+"+name.
				keyText = (isCtrlPressed(key)  ? (kCtrl +"+")  : "")
					+ (isShiftPressed(key) ? (kShift+"+") : "")
					+ (isAltPressed(key)   ? (kAlt+"+")   : "") + keyText;
			}
			return keyText;
		}
		private static Hashtable KeysTable;

		private static void AddCodeToTable(uint code) 
		{
			uint scancode = MapVirtualKey(code, 0);
		
			if (isKeyPad((Keys)code))
			{
				scancode |= 0x100;
			}
			string key = OverrideKey.GetKeyNameString(scancode);
			// Several codes can map to the same name; the first one added keeps the entry.
			if (!KeysTable.ContainsKey(key))
			{
				KeysTable.Add(key, code);
			}

		}

		private static Hashtable InitKeyStringTable()
		{
			// Initialize the static (shared) table to map keys to string versions for fast lookup
			KeysTable = new Hashtable();
			AddCodeToTable((uint)Keys.Escape);				// ESCAPE
			AddCodeToTable((uint)Keys.OemBackslash);		// OemBackslash
			AddCodeToTable((uint)Keys.OemCloseBrackets);	// OemCloseBrackets
			AddCodeToTable((uint)Keys.OemOpenBrackets);		// OemOpenBrackets
			AddCodeToTable((uint)Keys.Oemcomma);			// COMMA
			AddCodeToTable((uint)Keys.OemMinus);			// OemMinus
			AddCodeToTable((uint)Keys.OemPeriod);			// OemPeriod
			AddCodeToTable((uint)Keys.Oemplus);				// PLUS
			AddCodeToTable((uint)Keys.OemQuestion);			// QUESTION_MARK
			AddCodeToTable((uint)Keys.OemQuotes);			// QUOTE
			AddCodeToTable((uint)Keys.OemSemicolon);		// SEMICOLON
			AddCodeToTable((uint)Keys.Oemtilde);			// TILDE
			AddCodeToTable((uint)Keys.Prior);				// PAGE UP
			AddCodeToTable((uint)Keys.Next);				// PAGE DOWN
			AddCodeToTable((uint)Keys.End);					// END
			AddCodeToTable((uint)Keys.Home);				// HOME
			AddCodeToTable((uint)Keys.Left);				// LEFT ARROW
			AddCodeToTable((uint)Keys.Up);					// UP ARROW
			AddCodeToTable((uint)Keys.Right);				// RIGHT ARROW
			AddCodeToTable((uint)Keys.Down);				// DOWN ARROW
			AddCodeToTable((uint)Keys.Insert);				// INSERT
			AddCodeToTable((uint)Keys.Delete);				// DELETE
			AddCodeToTable((uint)Keys.NumPad0);				// NKEY_0
			AddCodeToTable((uint)Keys.NumPad1);				// NKEY_1
			AddCodeToTable((uint)Keys.NumPad2);				// NKEY_2
			AddCodeToTable((uint)Keys.NumPad3);				// NKEY_3
			AddCodeToTable((uint)Keys.NumPad4);				// NKEY_4
			AddCodeToTable((uint)Keys.NumPad5);				// NKEY_5
			AddCodeToTable((uint)Keys.NumPad6);				// NKEY_6
			AddCodeToTable((uint)Keys.NumPad7);				// NKEY_7
			AddCodeToTable((uint)Keys.NumPad8);				// NKEY_8
			AddCodeToTable((uint)Keys.NumPad9);				// NKEY_9
			AddCodeToTable((uint)Keys.F1);					// F1
			AddCodeToTable((uint)Keys.F2);					// F2
			AddCodeToTable((uint)Keys.F3);					// F3
			AddCodeToTable((uint)Keys.F4);					// F4
			AddCodeToTable((uint)Keys.F5);					// F5
			AddCodeToTable((uint)Keys.F6);					// F6
			AddCodeToTable((uint)Keys.F7);					// F7
			AddCodeToTable((uint)Keys.F8);					// F8
			AddCodeToTable((uint)Keys.F9);					// F9
			AddCodeToTable((uint)Keys.F10);					// F10
			AddCodeToTable((uint)Keys.F11);					// F11
			AddCodeToTable((uint)Keys.F12);					// F12

		return KeysTable;
		}

		internal static uint ConvertOneKeyCode(string key) 
		{
			
			// Null or empty text gives 0, the same result as an unknown key.
			if ((key == null) || (key.Length == 0)) return 0;
			// Find string from codes
			string keyUpper = key.ToUpper();
			if (KeysTable == null)
			{
				InitKeyStringTable();
			}
			// Lookup uses the upper-cased text, so only table names that are already upper case
			// can match.
			if (KeysTable.ContainsKey(keyUpper))
			{
				uint code = (uint)KeysTable[keyUpper];

				return code;
			}

			// A single letter or digit maps to its character code, which equals the Keys value.
			// For example, "a" becomes 'A' = 65 = Keys.A, and "7" becomes 55 = Keys.D7.
			if (key.Length == 1)
			{
				char ch = keyUpper[0];
				if ( (ch >='0' && ch<='9') ||(ch>='A' && ch<='Z'))
				{
					return ch;
				}
			}
			return 0;
		}

		public static string GetValidKeyText(KeyEventArgs e, bool bForAccelerator, ref uint scancode) 
		{
            Keys fullKey = e.KeyData;
			// Even a rejected key is passed on when it is Backspace or Delete, so convertKey can
			// turn it into a clear request.
			bool isOkayKey = !isInvalidKey(fullKey) && isValidKey(e, bForAccelerator);

			if (isOkayKey || (fullKey == Keys.Back) || (fullKey == Keys.Delete)) {
				return convertKey(fullKey, bForAccelerator, ref scancode);
			}
			else return "";
		}

        /// <summary>
        /// This is used to convert a string override macro when it is in the form
        /// "Ctrl+Shift+K" to the Encoded representation 
        /// </summary>
        /// <param name="keys">String represention of the keys</param>
        /// <returns>Encoded override key</returns>
        public static uint ParseOverrideKeyString(string keys) 
		{
			uint combo = 0;
			uint code   = 0;
            // Exact, case-sensitive comparison with the localized Shift name. Shift alone is
            // encoded as the Shift flag plus the ShiftKey code.
            if ( keys == kShift )
				return (uint)(Keys.Shift | Keys.ShiftKey); // shift alone is a legal override.
			if (AcceleratorKeyCombo.ParseKeyCode(keys, ref combo, ref code)) 
				return code | combo;
			// 0 means the text could not be parsed.
			return 0;
        }


	} // end of class KeyClassifier
}
