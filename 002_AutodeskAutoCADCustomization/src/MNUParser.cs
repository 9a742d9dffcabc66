/*
 * Turns a legacy text menu source into ManItemData records, one per meaningful line, and hands
 * each to the callback registered through MenuBuilder.SetCallback. OnOpenMenuSource walks the
 * file, tracking the current *** section and the menu group. Header, submenu and blank lines get a
 * token. Item lines go through ParseItem, which splits tag, label and command and passes the label
 * to a section-specific reader. The callback's return values are summed into a static error count
 * that halts reading at nMaxErrs, and the callback must be set before reading.
 */
using System;
using System.IO;
using System.Text.RegularExpressions;

namespace Autodesk.AutoCAD.MNUParser
{
    /// <summary>The kinds of toolbar lines in a legacy menu source.</summary>
    public enum QuadatorMacroType
    {
        /// <summary>
        /// Stored in ManItemData.kToolType: NULL for a _Toolbar header and for any toolbar label
        /// that is not a recognised _Kind(...) form, MACRO for _Button, SPACE for [--], CONTROL for
        /// _Control and SUBM for _Flyout.
        /// </summary>
        QUADATOR_MACRO_TYPE_NULL = 0,
        QUADATOR_MACRO_TYPE_MACRO = 1,
        QUADATOR_MACRO_TYPE_SPACE = 2,
        QUADATOR_MACRO_TYPE_CONTROL = 3,
        QUADATOR_MACRO_TYPE_SUBM = 4,
    }

    /// <summary>One parsed line of a legacy menu source (.mnu), handed to the menu builder.</summary>
    public class ManItemData
    {
        /// <summary>
        /// Holds a Parser token: the section token of a *** header, SUB_SECTION, SUB_SECTION_LINE,
        /// BLANK_LINE or ITEM_STRING.
        /// </summary>
        public int nNewToken;
        /// <summary>
        /// 1-based number of the item's last physical line, so an item joined from continuation
        /// lines carries the number of its final line.
        /// </summary>
        public int nFileLine;
        /// <summary>
        /// Set only by a "**name N" submenu header.
        /// </summary>
        public int nStartLine;
        public string pLabel_string = "";
        public string pTag_string = "";
        public string pExec_string = "";
        public string pKey;
        public string pAccelKeys;
        public bool bUseVirtual;
        public bool bUseTag;
        public bool bSeparator;
        public bool bPopup;
        public bool bEndHeir;
        /// <summary>
        /// Number of leading "&lt;-" markers in a POP label; bEndHeir is set whenever it is above
        /// 0.
        /// </summary>
        public int nEnd_count;
        public bool bGrayed;
        public bool bChecked;
        public bool bMnemonic;
        public char Mnemonic;
        public int kToolType;
        /// <summary>
        /// A ControlType value, or 0 when the _Control name matches none.
        /// </summary>
        public int kControlType;
        public int kOrientation;
        public bool bToolbarOn;
        public bool bToolbarOwnIcon;
        public int nXCoordinate;
        public int nYCoordinate;
        public int nRow;
        public string pToolAlias;
        public string pSmlImage;
        public string pLgImage;
        public string pSldname;
        public string pSldlib;
    }

    /// <summary>
    /// Returns how many errors the builder found in the item; the parser adds it to its running
    /// count.
    /// </summary>
    public delegate int MenuCallback(ManItemData item);

    /// <summary>Holds the callback the parser hands each parsed line to.</summary>
    public static class MenuBuilder
    {
        /// <summary>
        /// Static, so one callback serves every Parser; OnOpenMenuSource returns false without
        /// reading when it is null.
        /// </summary>
        internal static MenuCallback Callback;

        public static void SetCallback(MenuCallback callback)
        {
            Callback = callback;
        }
    }

    /// <summary>
    /// Reads a legacy menu source: ***section and **submenu headers, and item lines
    /// "[TAG ][label]command" (toolbar, accelerator and help-string lines in their own forms).
    /// Each line goes to the MenuBuilder callback; the callback returns the errors it found.
    /// </summary>
    public class Parser
    {
        public const int nMaxErrs = 20;
        /// <summary>
        /// Static and reset by each OnOpenMenuSource, so ErrorCount reports the latest read across
        /// all Parser instances.
        /// </summary>
        private static int errors;

        /// <summary>
        /// Section tokens double as nNewToken values for *** header items.
        /// </summary>
        const int BUTTON = 0x102, AUX = 0x103, POP = 0x104, IMAGE = 0x105, SCREEN = 0x106, TABLET = 0x107,
                  MENUGROUP = 0x108, SUB_SECTION_LINE = 0x10A, SUB_SECTION = 0x10B, BLANK_LINE = 0x10D,
                  ACCELERATORS = 0x10F, HELPSTRINGS = 0x110, TOOLBARS = 0x111, ITEM_STRING = 0x11b;

        public static int ErrorCount()
        {
            return errors;
        }

        public bool OnOpenMenuSource(string fileName)
        {
            errors = 0;
            if (MenuBuilder.Callback == null || !File.Exists(fileName))
                return false;
            int section = 0;
            // The menu group names the file among those open at once (its file name until the ***MENUGROUP line).
            string group = Path.GetFileNameWithoutExtension(fileName);
            string[] lines = File.ReadAllLines(fileName);
            // Reading stops once callback-reported errors reach nMaxErrs (20); the result is true
            // only if the count stayed below that.
            for (int i = 0; i < lines.Length && errors < nMaxErrs; i++)
            {
                string line = lines[i];
                // A trailing "+" continues the item on the next line.
                while (line.EndsWith("+") && i + 1 < lines.Length)
                    line = line.Substring(0, line.Length - 1) + lines[++i];
                string text = line.Trim();
                // The comment test runs after continuation lines are joined, on the trimmed text.
                if (text.StartsWith("//"))
                    continue;
                ManItemData item = new ManItemData();
                item.nFileLine = i + 1;
                if (text.StartsWith("***"))
                {
                    // The lazy name group leaves trailing digits to the next group: "POP12" yields
                    // name "POP", and "MENUGROUP=MYMENU" yields "MENUGROUP" with "MYMENU" in group
                    // 4. Text the pattern rejects gives an empty name, which maps to section 0.
                    Match m = Regex.Match(text.Substring(3), @"^(\w+?)(\d*)\s*(=\s*(.*))?$");
                    string name = m.Groups[1].Value.ToUpperInvariant();
                    item.nNewToken = section = SectionToken(name);
                    // Other headers keep the whole text after the asterisks, so "POP12" is passed
                    // with its number.
                    item.pLabel_string = name == "MENUGROUP" ? m.Groups[4].Value.Trim() : text.Substring(3).Trim();
                    if (name == "MENUGROUP")
                        group = item.pLabel_string;
                    // An unknown header is not reported, yet the current section becomes 0, so
                    // following items are parsed with no section rules.
                    if (section == 0)
                        continue;
                }
                else if (text.StartsWith("**"))
                {
                    // "**FILE 3" gives label "FILE" and SUB_SECTION_LINE with nStartLine 3; with
                    // no second word, or a non-numeric one, the token stays SUB_SECTION.
                    string[] parts = text.Substring(2).Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                    if (parts.Length == 0)
                        continue;
                    item.pLabel_string = parts[0];
                    item.nNewToken = SUB_SECTION;
                    if (parts.Length > 1 && int.TryParse(parts[1], out item.nStartLine))
                        item.nNewToken = SUB_SECTION_LINE;
                }
                else if (text.Length == 0)
                {
                    // Blank lines matter only in the SCREEN section, where they are reported as
                    // BLANK_LINE; elsewhere they are dropped.
                    if (section != SCREEN)
                        continue;
                    item.nNewToken = BLANK_LINE;
                }
                else
                {
                    item.nNewToken = ITEM_STRING;
                    ParseItem(section, text, item, group);
                }
                // Header and submenu lines reach the callback too, not only items.
                errors += MenuBuilder.Callback(item);
            }
            return errors < nMaxErrs;
        }

        /// <summary>
        /// Matches the upper-cased name exactly; anything else gives 0.
        /// </summary>
        private static int SectionToken(string name)
        {
            switch (name)
            {
                case "MENUGROUP": return MENUGROUP;
                case "BUTTONS": return BUTTON;
                case "AUX": return AUX;
                case "POP": return POP;
                case "IMAGE": return IMAGE;
                case "SCREEN": return SCREEN;
                case "TABLET": return TABLET;
                case "ACCELERATORS": return ACCELERATORS;
                case "HELPSTRINGS": return HELPSTRINGS;
                case "TOOLBARS": return TOOLBARS;
            }
            return 0;
        }

        /// <summary>Splits "[TAG ][label]command" and reads the label's own syntax for the section.</summary>
        private static void ParseItem(int section, string text, ManItemData item, string group)
        {
            // The tag is the leading run before any space or '[', the label the shortest bracketed
            // text, the command the rest: "ID_Open [&Open...]^C^Copen" gives tag "ID_Open", label
            // "&Open..." and command "^C^Copen".
            Match m = Regex.Match(text, @"^(?<tag>[^\s\[]+)?\s*(\[(?<label>.*?)\])?(?<exec>.*)$");
            item.pTag_string = m.Groups["tag"].Value;
            string label = m.Groups["label"].Success ? m.Groups["label"].Value : "";
            string exec = m.Groups["exec"].Value;
            // Without a bracketed label the leading word is the start of the command rather than a
            // tag, so it moves back into exec; accelerator lines keep it as their tag.
            if (!m.Groups["label"].Success && item.pTag_string.Length > 0 && section != ACCELERATORS)
            {
                exec = item.pTag_string + exec;
                item.pTag_string = "";
            }
            item.pExec_string = exec;
            item.bUseTag = item.pTag_string.Length > 0;
            // The builder takes a line's tag as its element's UID: an untagged line's is its own, from its
            // menu group and line, so it is unique among the files the editor holds at once.
            if (!item.bUseTag)
                item.pTag_string = "ID_" + group + "_" + item.nFileLine;
            // The toolbar and accelerator readers set pLabel_string themselves and return early;
            // other sections reach the assignment at the end.
            switch (section)
            {
                case TOOLBARS:
                    ParseToolbarLabel(label, item);
                    return;
                case ACCELERATORS:
                    ParseAccelerator(label, item);
                    return;
                case IMAGE:
                    // "mylib(sld1,Text)" gives library "mylib", slide "sld1" and label "Text"; a
                    // label not in that form serves as both slide name and label.
                    Match slide = Regex.Match(label, @"^(?<lib>[^(]+)\((?<sld>[^,)]*)(,(?<text>[^)]*))?\)$");
                    if (slide.Success)
                    {
                        item.pSldlib = slide.Groups["lib"].Value;
                        item.pSldname = slide.Groups["sld"].Value;
                        label = slide.Groups["text"].Value;
                    }
                    else
                        item.pSldname = label;
                    break;
                case POP:
                    // Markers are stripped in a fixed order: "<-<-~Exit" sets nEnd_count 2 and
                    // bEndHeir, then bGrayed, leaving "Exit"; a marker out of this order stays in
                    // the label text.
                    while (label.StartsWith("<-"))
                    {
                        item.bEndHeir = true;
                        item.nEnd_count++;
                        label = label.Substring(2);
                    }
                    if (label.StartsWith("->"))
                    {
                        item.bPopup = true;
                        label = label.Substring(2);
                    }
                    if (label == "--")
                    {
                        item.bSeparator = true;
                        label = "";
                    }
                    if (label.StartsWith("~"))
                    {
                        item.bGrayed = true;
                        label = label.Substring(1);
                    }
                    if (label.StartsWith("!."))
                    {
                        item.bChecked = true;
                        label = label.Substring(2);
                    }
                    break;
            }
            item.pLabel_string = label;
        }

        /// <summary>[_Toolbar("name", orient, show, x, y, rows)], [_Button("name", small, large)], [--], [_Control(type)], [_Flyout("name", small, large, own icon, alias)].</summary>
        private static void ParseToolbarLabel(string label, ManItemData item)
        {
            if (label.Trim() == "--")
            {
                item.kToolType = (int)QuadatorMacroType.QUADATOR_MACRO_TYPE_SPACE;
                return;
            }
            Match m = Regex.Match(label, @"^\s*_(?<kind>\w+)\s*\((?<args>.*)\)\s*$");
            // A label not in _Kind(args) form keeps its text, and kToolType stays 0.
            if (!m.Success)
            {
                item.pLabel_string = label;
                return;
            }
            // Splits only on commas followed by an even number of quotes, so a comma inside a
            // quoted name survives: "A, B" and _Top come out as two arguments once quotes are
            // trimmed.
            string[] args = Regex.Split(m.Groups["args"].Value, @",(?=(?:[^""]*""[^""]*"")*[^""]*$)");
            for (int i = 0; i < args.Length; i++)
                args[i] = args[i].Trim().Trim('"');
            // Missing arguments read as "", so a short list leaves later strings empty and numbers
            // 0, since int.TryParse yields 0 on failure.
            Func<int, string> arg = i => i < args.Length ? args[i] : "";
            switch (m.Groups["kind"].Value.ToLowerInvariant())
            {
                case "toolbar":
                    item.kToolType = (int)QuadatorMacroType.QUADATOR_MACRO_TYPE_NULL;
                    item.pLabel_string = arg(0);
                    // The leading underscore is dropped and the name matched case-insensitively;
                    // Enum.Parse throws ArgumentException when it matches no ToolbarOrient member.
                    item.kOrientation = (int)Enum.Parse(typeof(Autodesk.AutoCAD.Customization.ToolbarOrient), arg(1).TrimStart('_'), true);
                    item.bToolbarOn = string.Equals(arg(2).TrimStart('_'), "Show", StringComparison.OrdinalIgnoreCase);
                    int.TryParse(arg(3), out item.nXCoordinate);
                    int.TryParse(arg(4), out item.nYCoordinate);
                    int.TryParse(arg(5), out item.nRow);
                    break;
                case "button":
                    item.kToolType = (int)QuadatorMacroType.QUADATOR_MACRO_TYPE_MACRO;
                    item.pLabel_string = arg(0);
                    item.pSmlImage = arg(1);
                    item.pLgImage = arg(2);
                    break;
                case "control":
                    item.kToolType = (int)QuadatorMacroType.QUADATOR_MACRO_TYPE_CONTROL;
                    object control;
                    // "_Layer" is looked up as "LayerControl"; an unmatched name gives control
                    // type 0.
                    item.kControlType = TryControl(arg(0).TrimStart('_') + "Control", out control) ? (int)control : 0;
                    break;
                case "flyout":
                    item.kToolType = (int)QuadatorMacroType.QUADATOR_MACRO_TYPE_SUBM;
                    item.pLabel_string = arg(0);
                    item.pSmlImage = arg(1);
                    item.pLgImage = arg(2);
                    item.bToolbarOwnIcon = string.Equals(arg(3).TrimStart('_'), "OwnIcon", StringComparison.OrdinalIgnoreCase);
                    item.pToolAlias = arg(4);
                    break;
            }
        }

        private static bool TryControl(string name, out object value)
        {
            // Scans the names to match case-insensitively, then parses the exact member name
            // found.
            foreach (string n in Enum.GetNames(typeof(Autodesk.AutoCAD.Customization.ControlType)))
                if (string.Equals(n, name, StringComparison.OrdinalIgnoreCase))
                {
                    value = Enum.Parse(typeof(Autodesk.AutoCAD.Customization.ControlType), n);
                    return true;
                }
            value = null;
            return false;
        }

        /// <summary>[CONTROL+SHIFT+"A"] or ["F1"]: modifiers in pAccelKeys (CONTROL as the customization's CTRL), the key in pKey (a quoted key is virtual).</summary>
        private static void ParseAccelerator(string label, ManItemData item)
        {
            // CONTROL+SHIFT+"A" splits into three parts: the quoted last part sets bUseVirtual and
            // pKey "A", and the rest joins back as "CTRL+SHIFT"; an empty label leaves key and
            // modifiers empty.
            string[] parts = label.Split('+');
            string key = parts[parts.Length - 1].Trim();
            item.bUseVirtual = key.StartsWith("\"");
            item.pKey = key.Trim('"');
            item.pAccelKeys = string.Join("+", parts, 0, parts.Length - 1).Trim().ToUpperInvariant().Replace("CONTROL", "CTRL");
            item.pLabel_string = label;
        }
    }
}
