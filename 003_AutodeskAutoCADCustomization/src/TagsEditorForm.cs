/*
 * Edits a list of tags in a modal dialog built on a rich text box, where font size tells committed
 * tags (11 pt) from text still being typed (10 pt), and each entry ends with a comma. A
 * placeholder string read from the resources stays appended after the real text, and
 * GetBoxTextRealLength leaves it out. The form keeps its own selection in SelRange, painted with
 * background colors, while the handlers mostly keep the native selection at zero length. Typing
 * opens a flyout checklist of matching tags from ExistingTags, which must be set before
 * construction. Flags such as b_DisableSelectChange keep the code's own edits from re-entering
 * SelectionChanged and TextChanged.
 */
#pragma warning disable CA1416

namespace Autodesk.AutoCAD.Customization
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Data;
    using System.Text;
    using System.Windows.Forms;
    using System.Collections;
    using System.Collections.Specialized;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Callers read Result after the dialog closes; it is the collection passed to the constructor
    /// unless OK found a changed tag list, in which case it is a new collection holding that list.
    /// </summary>
    internal class TagsEditorForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Must be filled before a form is constructed: the constructor reads Count and casts every
        /// item to string, so a null list throws NullReferenceException and a non-string item
        /// throws InvalidCastException.
        /// </summary>
        public static ArrayList ExistingTags = null;
        /// <summary>
        /// Copied into MacroNameLabel once, in the constructor; changing it later does not update a
        /// form that is already open.
        /// </summary>
        public static string MacroName = "";

        /// <summary>
        /// Used to trim entries read back from the box. Trim removes these characters only at the
        /// two ends, so spaces inside a tag such as "line type" are kept.
        /// </summary>
        private char[] TrimChar = new char[] { ' ', ',', '\n', '\r' };
        /// <summary>
        /// KeyPress refuses further characters once the edit-font word under the caret reaches this
        /// many characters, and GetResult cuts longer entries to this length.
        /// </summary>
        private int MAXTagLength = 256;

        /// <summary>
        /// Tick count in milliseconds of the last double click, or -1 when none is pending.
        /// MouseDown reads it and then clears it.
        /// </summary>
        private int LastDClickTime = -1;

        private System.Windows.Forms.Button BTN_OK;
        private System.Windows.Forms.Button BTN_Cancel;
        private System.Windows.Forms.Label Name_Label;
        private System.Windows.Forms.Label Tag_Label;
        private System.Windows.Forms.Label MacroNameLabel;
        /// <summary>
        /// Declared as RichTextBoxEx so that reading Text goes through the control's EM_GETTEXTEX
        /// message instead of the base property; every offset this form computes is taken against
        /// that text.
        /// </summary>
        private RichTextBoxEx richTextBox1;
        private System.Windows.Forms.CheckedListBox checkedListBox1;
        /// <summary>
        /// Borderless form owned by this dialog that hosts checkedListBox1 as the suggestion list.
        /// ShowCheckedListBox places it under the caret and TagsEditorForm_Move drags it along with
        /// the dialog.
        /// </summary>
        private System.Windows.Forms.Form FlyOut;

        /// <summary>
        /// Returned by Result. btnOK_Click replaces it with a new collection only when the edited
        /// list differs from the one the dialog started with.
        /// </summary>
        private StringCollection _CurrentTags;
        /// <summary>
        /// Static, so it is shared by every instance of the form. Helpers set it true while they
        /// move the selection to probe fonts and then set it false on exit; because a nested helper
        /// clears it early, callers set it true again after such calls before touching the
        /// selection.
        /// </summary>
        private static bool b_DisableSelectChange = false;
        /// <summary>
        /// Set by DelSelection when the deleted range was the whole text or ended before a line
        /// break, a committed tag or the end of the real text. UndoOperation then undoes one extra
        /// step, and SetUndoTimesForValidInput chooses TRIPLE.
        /// </summary>
        private bool b_IfPopulateCommasWhenDel;

        /// <summary>
        /// True when the last deleted selection ended on the last real character, right before the
        /// placeholder; SetUndoTimesForValidInput turns it into FOUR or FIVE undo steps.
        /// </summary>
        private bool b_IsSelBeforeAddaTag;
        /// <summary>
        /// True when the last deleted selection covered the whole real text;
        /// SetUndoTimesForValidInput then asks for FOUR undo steps.
        /// </summary>
        private bool b_IsSelAll;
        /// <summary>
        /// True when the last deleted selection reached the end of the real text and both its first
        /// character and the character before it were edit-font text; this raises the undo count to
        /// FIVE.
        /// </summary>
        private bool b_IsCutLeftEditFontBeforeAddaTag;

        /// <summary>
        /// True while the flyout list is visible. HideCheckedListBox does nothing unless it is set,
        /// so it can be called from any handler without checking first.
        /// </summary>
        private bool b_IsShowCheckedListBox;
        /// <summary>
        /// Set while ShowCheckedListBox fills the list, so the ItemCheck events raised by
        /// SetItemChecked return at once instead of editing the text box.
        /// </summary>
        private bool b_CheckList_ItemCheck_Load;
        /// <summary>
        /// While the list has focus, TextChanged does not rebuild or reopen it.
        /// </summary>
        private bool b_IsCheckListFocus;
        /// <summary>
        /// Assigned in TextChanged when suggestions open; ItemCheck and SelectedIndexChanged write
        /// its strTag back into the box as edit text when a choice is undone or cleared.
        /// </summary>
        private StrRange strR_OnEdit; //保存当前静态光标下的一个String(是EditFont):它和ShowCheckedListBox息息有关

        private int i_AddedDefinednums; //当定义的文本接连不断被加入到CheckedListBox时, 如当选中 dianji时 add diangong time,这三个文本会被插入到当前ibeam后,但我们只能保留最后一次检测到的选中状态
                                        //i_AddedDefinednums就是控制只保留最后一次的检测选中状态.当从CheckedLisBox移去这些定义的文件标签时,如移去diangong,则dianji会被选,移去 dianji时 time 也相同
                                        //i_AddedDefinednums==0, 则会添加 strR_OnEdit 所指定的文件标签 (只要有移去被定义的文本即可)
        private string strAddaTag;
        /// <summary>
        /// Client width of the box in pixels, read at layout time; InitialTags wraps tags so that
        /// each line's measured width stays within it.
        /// </summary>
        private int BoxWidth;

        /// <summary>
        /// Tags the dialog started with, in their original order. InitialTags lays them out and
        /// ResultChanged compares the edited list against them position by position.
        /// </summary>
        private StringCollection DefinedTags;
        /// <summary>
        /// Copy of ExistingTags taken at construction; GetSimilarStrFromCUIFile searches only this
        /// copy for suggestions.
        /// </summary>
        private StringCollection AllDefinedTags;

        /// <summary>
        /// Committed tags are written in this 11 pt font. EqualIntegerFont and EqualEditFont
        /// compare only the size, so the two fonts must keep different sizes or tags and typed text
        /// can no longer be told apart.
        /// </summary>
        private Font IntegerFont;
        /// <summary>
        /// Text being typed is written in this 10 pt font; SetInputPosEditFont makes it the font of
        /// the next typed character.
        /// </summary>
        private Font EditFont;

        /// <summary>
        /// The form's own selection, inclusive at both ends and empty when iLeft is negative or
        /// iRight is less than iLeft. It is shown by background colors, not by the native
        /// selection.
        /// </summary>
        private SelectionRange SelRange;

        /// <summary>
        /// Number of RichTextBox undo steps the next Undo must replay to reverse the last user
        /// action, since the code's own follow-up edits (commas, placeholder insertion and removal)
        /// each add undo steps.
        /// </summary>
        private NeedUndoTimes LastNeedUndos;

        /// <summary>
        /// Offset of the flyout from the dialog's location, recorded when the list is shown or
        /// moved, so TagsEditorForm_Move can keep the flyout in the same place relative to the
        /// dialog.
        /// </summary>
        private Point Pt_Distance = new Point(0, 0);

        /// <summary>
        /// Set by a left button press without Shift; MouseMove turns b_IsMouseSelecting on only
        /// while it is set, and MouseUp or MouseLeave clear both.
        /// </summary>
        private bool b_IsMouseDown;
        private bool b_IsMouseSelecting;

        /// <summary>
        /// UndoOperation and the Undo menu item act only when this is true or SelRange holds a
        /// selection.
        /// </summary>
        private bool b_IsTextEdited;

        /// <summary>
        /// Real text length last seen by IsRealTextChanged; the constructor sets the first value.
        /// </summary>
        private int LastLength;

        private System.Windows.Forms.ContextMenu EditContextMenu;
        private System.Windows.Forms.MenuItem menuItem_separator1;
        private System.Windows.Forms.MenuItem menuItem_separator2;
        private System.Windows.Forms.MenuItem menuItem_separator3;
        private System.Windows.Forms.MenuItem menuItem_Edit;
        private System.Windows.Forms.MenuItem menuItem_Undo;
        private System.Windows.Forms.MenuItem menuItem_Cut;
        private System.Windows.Forms.MenuItem menuItem_Copy;
        private System.Windows.Forms.MenuItem menuItem_Paste;
        private System.Windows.Forms.MenuItem menuItem_Delete;
        private System.Windows.Forms.MenuItem menuItem_SelectAll;

        /// <summary>
        /// While true, SelectionChanged and TextChanged return at once, so the constructor and
        /// InitialTags can build the text without triggering comma, placeholder or suggestion
        /// logic.
        /// </summary>
        private bool b_IsInitialTags;
        /// <summary>
        /// Anchor of the current selection: the caret position where a mouse drag or Shift
        /// selection started. SelectionChanged compares the new caret with it to decide whether the
        /// selection grows or shrinks, and UndoOperation returns the caret here.
        /// </summary>
        private int i_MouseDownPos;

        private bool b_IsMouseShift_Select;
        /// <summary>
        /// Drag state: 0 when no drag, 1 once MouseMove sees the button down, 2 after
        /// SelectionChanged has handled the first drag step. At 1, a whole-tag selection made by
        /// MouseDown is cleared before the drag is painted.
        /// </summary>
        private int i_IsMouseSelecting_Begin;
        /// <summary>
        /// One-shot flag: the next TextChanged skips IsRealTextChanged and clears it, so the
        /// b_IsTextEdited value just set by KeyPress, KeyDown or paste is not recomputed from the
        /// length.
        /// </summary>
        private bool b_DisableTestTextEdited = false;
        /// <summary>
        /// Set by KeyDown for a plain Up key that may move the caret; the next SelectionChanged
        /// reads it to pull the caret out of a committed tag and then clears it.
        /// </summary>
        private bool b_IsUpArrowPress;
        /// <summary>
        /// Same as b_IsUpArrowPress for the Down key; SelectionChanged moves the caret forward past
        /// the tag instead of back.
        /// </summary>
        private bool b_IsDownArrowPress;
        /// <summary>
        /// True while Shift+Up or Shift+Down is held; SelectionChanged uses it to choose between
        /// GetCursorValidLeft and GetCursorValidRight when snapping selection ends to tag
        /// boundaries.
        /// </summary>
        private bool b_IsUpDownArrow_Shift;
        private bool b_IsShiftKeyDown;
        /// <summary>
        /// While Ctrl is down, KeyPress discards every character so Ctrl shortcuts handled in
        /// KeyDown do not also insert text.
        /// </summary>
        private bool b_IsCtrlKeyDown;
        /// <summary>
        /// Anchor recorded when Shift goes down; a Shift+click uses it as i_MouseDownPos when no
        /// highlight exists yet.
        /// </summary>
        private int i_LastSelStartAtShift;
        /// <summary>
        /// Guards SelectionChanged against re-entry while it changes the selection itself.
        /// </summary>
        private bool b_IsInSelectChange;
        /// <summary>
        /// Guards TextChanged against re-entry while it inserts commas itself.
        /// </summary>
        private bool b_IsInTextChange;
        /// <summary>
        /// Set while UndoOperation replays undo steps; TextChanged then updates only the edited
        /// state and skips its comma and suggestion logic.
        /// </summary>
        private bool b_DisableTextChange;

        /// <summary>
        /// Each value equals the number of Undo calls UndoOperation makes; DEFAULT and ONE both
        /// fall into its adaptive branch, which decides between one and three steps by inspecting
        /// the text.
        /// </summary>
        private enum NeedUndoTimes
        {
            DEFAULT = 0,
            ONE = 1,
            TWO = 2,
            TRIPLE = 3,
            FOUR = 4,
            FIVE = 5
        }

        /// <summary>
        /// Rich text box whose Text getter asks the control for its text in UTF-16 with two
        /// SendMessage calls: first the length, then the text into a buffer of that size.
        /// </summary>
        private class RichTextBoxEx : RichTextBox
        {
            #region -- The Native Implementation --
            const int WM_USER = 0x0400;
            const int EM_GETTEXTEX = WM_USER + 94;
            //- usage: SendMessage(hwnd, EM_GETTEXTEX, &GETTEXTLENGTHEX, &TCHAR-buffer);
            const int EM_GETTEXTLENGTHEX = WM_USER + 95;
            //- usage: SendMessage(hwnd, EM_GETTEXTLENGTHEX, &GETTEXTLENGTHEX, 0);
            //   returns length in "preconverted" characters;
            const int GT_DEFAULT = 0;
            // GETTEXTEX flags (bitwise OR-able)
            const int GTL_DEFAULT = 0;
            //- : => same as TM_PLAINTEXT : GetWindowText
            const int GTL_CLOSE = 4;
            //- : => same as TM_TEXT      : WM_GETTEXT
            struct GETTEXTEX
            {
                public int cb;
                public int flags;
                public int codepage;
                public int lpDefaultChar;
                public int lpUsedDefChar;
            }
            struct GETTEXTLENGTHEX
            {
                public int flags;
                public int codepage;
            }
            [DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
            private extern static int SendMessage(
                IntPtr hWnd, int msg, ref GETTEXTEX wParam, System.Text.StringBuilder lParam);
            [DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
            private extern static int SendMessage(
                IntPtr hWnd, int msg, ref GETTEXTLENGTHEX wParam, int lParam);
            #endregion
            #region -- Class Definition --
            public override string Text
            {
                get
                {
                    GETTEXTLENGTHEX lenEx;
                    lenEx.flags = GTL_CLOSE;
                    // Code page 1200 is UTF-16, so len below counts UTF-16 characters and matches
                    // the buffer size computed from it.
                    lenEx.codepage = 1200; //CP_UTF16 (Unicode)

                    int len = SendMessage(this.Handle, EM_GETTEXTLENGTHEX,
                                          ref lenEx, 0);

                    GETTEXTEX ex = new GETTEXTEX();
                    // The buffer size passed in cb is in bytes, while len counts UTF-16
                    // characters; the extra 2 bytes leave room for the terminating null. For
                    // example, a 10-character text gives cb = 22.
                    ex.cb = len * 2 + 2;
                    ex.flags = GT_DEFAULT;
                    ex.codepage = 1200; //CP_UTF16 (Unicode)
                    // The builder's capacity is set to cb characters, which is at least twice what
                    // the text needs.
                    StringBuilder text = new StringBuilder(ex.cb);

                    // The return value of the call is not used; the builder ends at the
                    // terminating null written by the control.
                    SendMessage(this.Handle, EM_GETTEXTEX, ref ex, text);

                    return text.ToString();
                }
                set
                {
                    // Writing Text goes straight to the base class; only reading is redirected.
                    base.Text = value;
                }
            }
            #endregion
        }

        private bool b_DisableShowCheckListBox = false;
        /// <summary>
        /// A tag located in the box: strTag holds its trimmed text and iLeft..iRight its inclusive
        /// span, which normally includes the trailing comma. ToString returns strTag so the checked
        /// list displays the tag text, and ShowCheckedListBox treats an empty span as a tag not yet
        /// in the box.
        /// </summary>
        class StrRange
        {
            public string strTag; //the real string
            public int iLeft;
            public int iRight;

            public StrRange(string str, int l, int r)
            {
                strTag = str;
                iLeft = l;
                iRight = r;
            }
            public StrRange()
            {
                this.strTag = null;
                this.iLeft = -1;
                this.iRight = -1;
            }
            /// <summary>
            /// Counts both ends; for example iLeft 3 and iRight 7 give 5, and an empty range gives
            /// 0.
            /// </summary>
            public int Length()
            {
                if (iLeft >= 0 && iLeft <= iRight)
                {
                    return iRight - iLeft + 1;
                }
                return 0;
            }
            public bool Empty()
            {
                if (iLeft >= 0 && iRight >= iLeft)
                {
                    return false;
                }
                return true;
            }
            /// <summary>
            /// Clears only the span; strTag is kept, which ItemCheck relies on when it searches the
            /// box for the tag by text.
            /// </summary>
            public void SetEmpty()
            {
                this.iLeft = this.iRight = -1;
            }
            public override string ToString()
            {
                return this.strTag;
            }
        }
        /// <summary>
        /// Same inclusive convention as StrRange, without the text; used for the form's own
        /// selection.
        /// </summary>
        class SelectionRange
        {
            public int iLeft;
            public int iRight;

            public SelectionRange(int l, int r)
            {
                iLeft = l;
                iRight = r;
            }
            public SelectionRange()
            {
                this.iLeft = this.iRight = -1;
            }
            public int Length()
            {
                if (iLeft >= 0 && iLeft <= iRight)
                {
                    return iRight - iLeft + 1;
                }
                return 0;
            }
            public bool Empty()
            {
                if (iLeft >= 0 && iRight >= iLeft)
                {
                    return false;
                }
                return true;
            }
            public void SetEmpty()
            {
                this.iLeft = this.iRight = -1;
            }
        }

        #region -- 构造 --
        /// <summary>
        /// The order of steps matters: InitializeComponent creates richTextBox1 and loads
        /// strAddaTag, which the fonts and InitialTags then need, and LastLength is read only after
        /// the tags are laid out.
        /// </summary>
        public TagsEditorForm(System.Collections.Specialized.StringCollection currentTags)
        {
            b_IsInitialTags = true;
            _CurrentTags = currentTags;

            InitializeComponent();
            MacroNameLabel.Text = MacroName;
            EditFont = new Font(richTextBox1.Font.FontFamily, 10.0f, FontStyle.Regular);
            IntegerFont = new Font(richTextBox1.Font.FontFamily, 11.0f, FontStyle.Regular);

            DefinedTags = new StringCollection();
            for (int i = 0; i < currentTags.Count; i++)
            {
                DefinedTags.Add(currentTags[i]);
            }

            AllDefinedTags = new StringCollection();
            // Every item of ExistingTags is cast to string here.
            for (int i = 0; i < ExistingTags.Count; i++)
            {
                AllDefinedTags.Add((string)ExistingTags[i]);
            }
            InitialTags();

            // Baseline for IsRealTextChanged, so the initial layout does not count as an edit.
            LastLength = GetBoxTextRealLength();
            SelRange = new SelectionRange(-1, -1); SelRange.SetEmpty();

            // Without automatic word selection, native selections follow the pointer character by
            // character, which the boundary snapping in SelectionChanged expects.
            richTextBox1.AutoWordSelection = false;

            Pt_Distance = new Point(0, 0);
            FlyOut.Hide();
            b_IsInitialTags = false;
        }
        /// <summary>
        /// Rebuilds the box from DefinedTags: each tag goes in with IntegerFont followed by a
        /// comma, lines are broken by measured pixel width, and the placeholder is appended last
        /// with the caret placed in front of it.
        /// </summary>
        private void InitialTags()
        {
            b_IsInitialTags = true;
            b_DisableSelectChange = true;

            this.richTextBox1.Clear();
            BoxWidth = richTextBox1.Width;

            richTextBox1.Font = IntegerFont;

            int i;
            int CurrentWidth = 0;
            // A tag's width is its text width plus the width of one comma, since every tag is
            // written with its comma.
            int SpaceWidth = StringPixelWidth(",", IntegerFont);
            for (i = 0; i < DefinedTags.Count; i++)
            {
                int CurWidth = StringPixelWidth(DefinedTags[i], IntegerFont) + SpaceWidth;
                // Example with BoxWidth 200 and tag widths (comma included) 90, 90 and 60: the
                // first two fit for a total of 180, the third would make 240, so the else branch
                // breaks the line, resets CurrentWidth and retries the same tag on the new line.
                if (CurrentWidth + CurWidth <= BoxWidth)
                {
                    this.InsertIntegerFontStr(DefinedTags[i] + ",");
                    CurrentWidth += CurWidth;
                    // A line filled exactly gets its break right away, so the next tag starts on a
                    // fresh line.
                    if (CurrentWidth == BoxWidth)
                    {
                        int curIBeamPos = richTextBox1.SelectionStart;
                        richTextBox1.SelectedText = "\r\n";
                        richTextBox1.SelectionStart = curIBeamPos + 2;
                        CurrentWidth = 0;
                    }
                }
                else
                {
                    // A tag that does not fit first closes the current line, unless the line is
                    // still empty.
                    if (CurrentWidth != 0)
                    {
                        int curIBeamPos = richTextBox1.SelectionStart;
                        richTextBox1.SelectedText = "\r\n";
                        richTextBox1.SelectionStart = curIBeamPos + 2; //now it is at text length
                        CurrentWidth = 0;
                    }
                    // A tag wider than the whole box cannot fit on any line, so it is written on
                    // its own line followed by a break instead of being retried.
                    if (CurWidth > BoxWidth)
                    {
                        this.InsertIntegerFontStr(DefinedTags[i] + ",");
                        int curIBeamPos = richTextBox1.SelectionStart;
                        richTextBox1.SelectedText = "\r\n";
                        richTextBox1.SelectionStart = curIBeamPos + 2; //now it is at text length
                        CurrentWidth = 0;
                    }
                    else //put the current content to the next line
                    {
                        // Retries the same tag on the new line. The loop ends because CurrentWidth
                        // is now 0 and this branch is reached only when the tag fits within
                        // BoxWidth.
                        i = i - 1;
                    }
                }
            }
            // The placeholder is written in IntegerFont after the last tag, and the caret goes
            // back in front of it so new text is typed before the placeholder.
            int strAdda_Start = richTextBox1.Text.Length;
            this.InsertIntegerFontStr(strAddaTag);
            richTextBox1.SelectionStart = strAdda_Start;
            richTextBox1.SelectionLength = 0;
            SetInputPosEditFont();

            b_IsInitialTags = false;
            b_DisableSelectChange = false;
            b_IsTextEdited = false;
        }
        #endregion

        public StringCollection Result {
            get { return _CurrentTags; }
        }

        #region ---------EditContextMenu-----------
        /// <summary>
        /// Enables each context menu item from the current state just before the menu opens.
        /// </summary>
        private void EditContextMenu_Popup(object sender, System.EventArgs e)
        {
            if (Clipboard.ContainsText())
            {
                menuItem_Paste.Enabled = true;
            }
            else
            {
                menuItem_Paste.Enabled = false;
            }


            // Edit is offered only when SelRange covers exactly one committed tag together with
            // its comma.
            if (IsSelRangeIntegrFont())
            {
                menuItem_Edit.Enabled = true;
            }
            else
            {
                menuItem_Edit.Enabled = false;
            }

            if (SelRange.Empty())
            {
                menuItem_Copy.Enabled = false;
                menuItem_Cut.Enabled = false;
                menuItem_Delete.Enabled = false;
            }
            else
            {
                menuItem_Copy.Enabled = true;
                menuItem_Cut.Enabled = true;
                menuItem_Delete.Enabled = true;
            }

            // Select All needs real text; a box holding only the placeholder counts as empty.
            if (GetBoxTextRealLength() == 0)
            {
                menuItem_SelectAll.Enabled = false;
            }
            else
            {
                menuItem_SelectAll.Enabled = true;
            }


            // Same test as the guard in UndoOperation, so a disabled item matches an undo that
            // would do nothing.
            if (richTextBox1.CanUndo == true && (b_IsTextEdited || !SelRange.Empty()))
            {
                menuItem_Undo.Enabled = true;
            }
            else
            {
                menuItem_Undo.Enabled = false;
            }
        }
        /// <summary>
        /// Turns the selected committed tag back into editable text by giving it EditFont and
        /// default colors, then places the caret at SelRange.iRight, just before the tag's comma.
        /// </summary>
        private void menuItem_Edit_Click(object sender, System.EventArgs e)
        {
            b_DisableSelectChange = true;

            richTextBox1.Select(SelRange.iLeft, SelRange.Length());
            SetSelectionEditFont();
            SetSelectionDefaultColor();

            richTextBox1.SelectionLength = 0;
            richTextBox1.SelectionStart = SelRange.iRight;
            SelRange.SetEmpty();

            // The caret is now inside the real text, so IfNeedAddaTag may take the placeholder
            // away.
            this.IfNeedAddaTag();

            b_DisableSelectChange = false;
        }
        /// <summary>
        /// Copies the raw text of SelRange, commas and line breaks included; the clipboard is left
        /// alone when nothing is selected.
        /// </summary>
        private void CopyOperation()
        {
            if (!SelRange.Empty())
            {
                System.Windows.Forms.Clipboard.SetText(GetRichText().Substring(SelRange.iLeft, SelRange.Length()));
            }
        }
        /// <summary>
        /// After the deletion the undo state is reset, so the next Undo takes the adaptive one-step
        /// path rather than a count meant for typing over a selection.
        /// </summary>
        private void CutOperation()
        {
            if (!SelRange.Empty())
            {
                System.Windows.Forms.Clipboard.SetText(GetRichText().Substring(SelRange.iLeft, SelRange.Length()));

                DelSelection();
                b_IfPopulateCommasWhenDel = false;
                LastNeedUndos = NeedUndoTimes.DEFAULT;
            }
        }
        /// <summary>
        /// Pastes trimmed clipboard text; line breaks inside it become spaces so the paste stays on
        /// one line. A highlighted range is deleted first, with the suggestion list held back, and
        /// the undo count is then chosen from what the deletion recorded.
        /// </summary>
        private void PasteOperation()
        {
            if (System.Windows.Forms.Clipboard.ContainsText())
            {
                string strPaste = Clipboard.GetText().Trim(TrimChar);
                if (strPaste != null && strPaste != "")
                {
                    strPaste = strPaste.Replace('\r', ' ');
                    strPaste = strPaste.Replace('\n', ' ');
                    if (SelRange.Empty())
                    {
                        // The native selection is kept at zero length, so appending to
                        // SelectedText inserts the pasted text at the caret.
                        richTextBox1.SelectedText += strPaste;
                        LastNeedUndos = NeedUndoTimes.DEFAULT;
                    }
                    else
                    {
                        // Keeps TextChanged from opening suggestions for the intermediate text
                        // left by the deletion.
                        this.b_DisableShowCheckListBox = true;
                        DelSelection();
                        this.b_DisableShowCheckListBox = false;

                        richTextBox1.SelectedText += strPaste;

                        SetUndoTimesForValidInput();

                        // Marks the text as edited and keeps the next TextChanged from recomputing
                        // that from the length.
                        b_DisableTestTextEdited = true;
                        b_IsTextEdited = true;
                    }
                }
            }
        }
        /// <summary>
        /// Two modes. With a highlight present, Undo only clears the highlight and returns the
        /// caret to the selection anchor. Otherwise it replays LastNeedUndos native undo steps,
        /// then restores tracking of any highlighted text the undo brought back.
        /// </summary>
        private void UndoOperation()
        {
            if (richTextBox1.CanUndo == true && (b_IsTextEdited || !SelRange.Empty()))
            {
                if (b_IsShowCheckedListBox == true)
                {
                    this.HideCheckedListBox();
                }


                if (!SelRange.Empty())
                {
                    // The anchor is clamped: a negative anchor falls back to the caret, and one
                    // past the real text moves to its end so the caret never lands inside the
                    // placeholder.
                    int lastIBeamPos = i_MouseDownPos;
                    int BoxRealLen = GetBoxTextRealLength();

                    DisSelect();

                    if (lastIBeamPos < 0)
                    {
                        lastIBeamPos = richTextBox1.SelectionStart;
                    }
                    if (lastIBeamPos > BoxRealLen)
                    {
                        lastIBeamPos = BoxRealLen;
                    }

                    richTextBox1.SelectionStart = lastIBeamPos;
                    richTextBox1.SelectionLength = 0;

                    b_IsTextEdited = false;
                    b_IfPopulateCommasWhenDel = false;
                    b_IsSelBeforeAddaTag = false;
                    b_DisableTextChange = false;
                    b_IsSelAll = false;
                    b_IsCutLeftEditFontBeforeAddaTag = false;
                    LastNeedUndos = NeedUndoTimes.DEFAULT;
                    richTextBox1.SelectionLength = 0;
                    return;
                }

                // Keeps TextChanged from adding commas or opening suggestions while intermediate
                // undo states pass by.
                b_DisableTextChange = true;
                // For example, typing one character over a plain selection sets TWO: one step for
                // the deletion and one for the typed character.
                if (LastNeedUndos == NeedUndoTimes.TWO)
                {
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                }
                else if (LastNeedUndos == NeedUndoTimes.TRIPLE)
                {
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                }
                else if (LastNeedUndos == NeedUndoTimes.FOUR)
                {
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                }
                else if (LastNeedUndos == NeedUndoTimes.FIVE)
                {
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                    richTextBox1.Undo();
                }
                else
                {
                    // Adaptive path: undo once and compare texts. Another step is undone when a
                    // comma would be added automatically at the caret, when the last deletion was
                    // expected to add a comma, or when the step just undone only removed the
                    // placeholder (the new text equals the old text plus the placeholder).
                    string strOld = GetRichText();
                    richTextBox1.Undo();
                    string strNew = GetRichText();

                    if (IsNeedCommas() || b_IfPopulateCommasWhenDel || strNew == (strOld + strAddaTag))
                    {
                        richTextBox1.Undo();
                        this.IsRealTextChanged();
                    }
                    // A third step is undone when the caret still sits where an automatic comma
                    // would go.
                    if (IsNeedCommas())
                    {
                        richTextBox1.Undo();
                        this.IsRealTextChanged();
                    }
                }

                LastNeedUndos = NeedUndoTimes.DEFAULT;
                b_IfPopulateCommasWhenDel = false;

                // With the caret at the real end there is no restored text after it to inspect.
                int iBoxRealLen = GetBoxTextRealLength();
                if (richTextBox1.SelectionStart == iBoxRealLen)
                {
                    richTextBox1.SelectionLength = 0;
                    b_DisableTextChange = false;
                    return;
                }
                b_DisableSelectChange = true;
                // An undo can bring back text that still carries highlight backgrounds; scanning
                // from the caret finds that span so it is tracked in SelRange again.
                SelRange = FindColoredRange(richTextBox1.SelectionStart);
                if (!SelRange.Empty())
                {
                    int anIndex = richTextBox1.SelectionStart;
                    int aLen = richTextBox1.SelectionLength;

                    richTextBox1.Select(SelRange.iLeft, SelRange.Length());
                    // Highlighted text gets white foreground so it stays readable on its dark
                    // background.
                    if (richTextBox1.SelectionBackColor != Color.White)
                    {
                        richTextBox1.SelectionColor = Color.White;
                    }
                    int BoxLengthB4Add = GetBoxTextRealLength();
                    // When the restored span runs to the last real character, the placeholder is
                    // checked with the caret at the end before the old caret is restored.
                    if (SelRange.iRight == BoxLengthB4Add - 1)
                    {
                        richTextBox1.SelectionStart = BoxLengthB4Add;
                        richTextBox1.SelectionLength = 0;
                        this.IfNeedAddaTag();
                        b_DisableSelectChange = true;
                    }
                    richTextBox1.SelectionStart = anIndex;
                    richTextBox1.SelectionLength = aLen;
                }

                richTextBox1.SelectionLength = 0;
                b_DisableSelectChange = false;
                b_DisableTextChange = false;
                SetInputPosEditFont();

            }
        }
        private void menuItem_Undo_Click(object sender, System.EventArgs e)
        {
            UndoOperation();
        }
        private void menuItem_Cut_Click(object sender, System.EventArgs e)
        {
            CutOperation();
        }
        private void menuItem_Copy_Click(object sender, System.EventArgs e)
        {
            this.CopyOperation();
        }
        private void menuItem_Paste_Click(object sender, System.EventArgs e)
        {
            PasteOperation();
        }
        private void menuItem_Delete_Click(object sender, System.EventArgs e)
        {
            this.DelSelection();
        }
        private void menuItem_SelectAll_Click(object sender, System.EventArgs e)
        {
            SelectAllOperation();
        }
        /// <summary>
        /// Highlights the whole real text and makes it SelRange with the anchor at 0, leaving the
        /// caret at the real end. With no real text, SetSelRangeColor returns early and SelRange
        /// becomes 0..-1, which counts as empty.
        /// </summary>
        private void SelectAllOperation()
        {
            b_DisableSelectChange = true;
            int BoxRealLen = GetBoxTextRealLength();
            this.SetSelRangeColor(0, BoxRealLen);
            // Set again because SetSelRangeColor clears the flag on exit.
            b_DisableSelectChange = true;
            this.richTextBox1.SelectionLength = 0;
            this.richTextBox1.SelectionStart = BoxRealLen;
            SelRange.iLeft = 0;
            SelRange.iRight = BoxRealLen - 1;
            i_MouseDownPos = 0;
            this.SetInputPosEditFont();
            this.IfNeedAddaTag();
            b_DisableSelectChange = false;
        }
        #endregion

        #region 辅助函数
        /// <summary>
        /// Pixel width of the text as TextRenderer draws it with the given font; InitialTags uses
        /// it for line wrapping.
        /// </summary>
        private int StringPixelWidth(string str, Font CurFont)
        {
            return TextRenderer.MeasureText(str, CurFont).Width;
        }
        /// <summary>
        /// The placeholder is recognised only by the text ending with it.
        /// </summary>
        private bool IsBoxTextHasAddaTag()
        {
            if (richTextBox1.Text != null && richTextBox1.Text != "" && richTextBox1.Text.EndsWith(strAddaTag) == true)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Length of the text without the placeholder; for example, "abc," followed by a
        /// 9-character placeholder gives 13 minus 9, which is 4. Most range checks in this form use
        /// this value instead of TextLength.
        /// </summary>
        private int GetBoxTextRealLength()
        {
            if (this.IsBoxTextHasAddaTag())
            {
                return richTextBox1.TextLength - strAddaTag.Length;
            }
            return richTextBox1.TextLength;
        }
        /// <summary>
        /// True when the real text is empty, the caret is at 0, or the caret's line starts at index
        /// 0; KeyDown uses it to stop Up from leaving the first line.
        /// </summary>
        private bool IsIBeamAtFirstLine()
        {
            int CurIBeamPos = richTextBox1.SelectionStart;
            int BoxRealLen = GetBoxTextRealLength();
            if (BoxRealLen == 0 || CurIBeamPos == 0)
            {
                return true;
            }

            if (richTextBox1.GetFirstCharIndexOfCurrentLine() == 0)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Compares the caret's line with the line of the last real character, so a line holding
        /// only the placeholder is not counted; a caret at or past the real end always counts as on
        /// the last line.
        /// </summary>
        private bool IsIBeamAtLastLine()
        {
            int CurIBeamPos = richTextBox1.SelectionStart;
            int BoxRealLen = GetBoxTextRealLength();

            if (BoxRealLen == 0 || CurIBeamPos >= BoxRealLen)
            {
                return true;
            }
            int lineLast = richTextBox1.GetLineFromCharIndex(BoxRealLen - 1);
            int CurLine = richTextBox1.GetLineFromCharIndex(richTextBox1.GetFirstCharIndexOfCurrentLine());

            if (CurLine == lineLast)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Scans forward from IndexStart while characters carry a highlight background (DeepSkyBlue
        /// or Black); line break characters do not stop the scan. For example, with characters 5 to
        /// 8 highlighted and 9 plain, IndexStart 5 gives 5..8, and a plain character at IndexStart
        /// gives an empty range. The native selection is restored afterwards.
        /// </summary>
        private SelectionRange FindColoredRange(int IndexStart)
        {
            SelectionRange strRange = new SelectionRange();
            strRange.SetEmpty();

            int i_oldStart = richTextBox1.SelectionStart;
            int i_oldLength = richTextBox1.SelectionLength;

            int BoxRealLen = GetBoxTextRealLength();

            b_DisableSelectChange = true;
            string strAll = GetRichText();
            int i;
            for (i = IndexStart; i < BoxRealLen; i++)
            {
                richTextBox1.Select(i, 1);
                if (strAll[i] != '\r' && strAll[i] != '\n')
                {
                    if (richTextBox1.SelectionBackColor != Color.DeepSkyBlue
                         && richTextBox1.SelectionBackColor != Color.Black)
                    {
                        break;
                    }
                }
            }
            if (i != IndexStart)
            {
                strRange.iLeft = IndexStart;
                strRange.iRight = i - 1;
            }
            else
            {
                strRange.SetEmpty();
            }
            if (!strRange.Empty())
            {
                // A line break character at the end of the span is not counted as part of it.
                if (strAll[strRange.iRight] == '\r' || strAll[strRange.iRight] == '\n')
                {
                    strRange.iRight--;
                }
            }

            richTextBox1.SelectionStart = i_oldStart;
            richTextBox1.SelectionLength = i_oldLength;
            b_DisableSelectChange = false;

            return strRange;
        }
        /// <summary>
        /// Paints the span starting at iLeft with Length characters as highlight: committed tags
        /// white on black, runs of edit text white on DeepSkyBlue, '\n' left alone. The arguments
        /// are rejected when empty, negative or reaching past the real text. The return value is
        /// always null.
        /// </summary>
        private SelectionRange SetSelRangeColor(int iLeft, int Length)
        {
            int iRight = iLeft + Length - 1;
            if (iLeft > iRight || iLeft < 0)
            {
                return null;
            }
            int BoxRealLen = GetBoxTextRealLength();
            if (iLeft + Length > BoxRealLen)
            {
                return null;
            }
            b_DisableSelectChange = true;
            for (int i = iLeft; i <= iRight; i++)
            {
                if (IsIndexCharIntegerFont(i) == true)
                {
                    b_DisableSelectChange = true;
                    // A tag character makes the whole tag highlighted, and the loop jumps to the
                    // tag's end, so a tag only partly inside the span is painted completely, even
                    // beyond iRight.
                    StrRange strR = GetStrAtIndex(i);
                    richTextBox1.Select(strR.iLeft, strR.Length());
                    SetSelectionIntegerColor();
                    richTextBox1.SelectionLength = 0;
                    i = strR.iRight;
                }
                else
                {
                    if (richTextBox1.Text[i] == '\n')
                    {
                        b_DisableSelectChange = true;
                        continue;
                    }
                    b_DisableSelectChange = true;
                    int j;
                    // Extends the edit-text run up to the character before the next tag character,
                    // or to iRight when no tag follows, and paints the run in one call.
                    for (j = i + 1; j <= iRight; j++)
                    {
                        if (IsIndexCharIntegerFont(j))
                        {
                            break;
                        }
                    }
                    if (j > iRight)
                    {
                        j = iRight;
                    }
                    else
                    {
                        j--;
                    }
                    richTextBox1.Select(i, j - i + 1);
                    SetSelectionEditColor();
                    richTextBox1.SelectionLength = 0;

                    i = j;
                }
            }
            richTextBox1.SelectionLength = 0;
            b_DisableSelectChange = false;
            return null;
        }
        /// <summary>
        /// Inserts at the caret, selects the inserted text to give it EditFont, then leaves the
        /// caret after it with edit-typing attributes.
        /// </summary>
        private void InsertEditFontStr(string strInsert)
        {
            int nOld = richTextBox1.SelectionStart;

            richTextBox1.SelectionLength = 0;
            richTextBox1.SelectedText = strInsert;
            richTextBox1.Select(nOld, strInsert.Length);
            richTextBox1.SelectionFont = EditFont;
            richTextBox1.SelectionLength = 0;

            richTextBox1.SelectionStart += strInsert.Length;
            SetInputPosEditFont();
        }
        /// <summary>
        /// Same as InsertEditFontStr with IntegerFont, except the native selection is not collapsed
        /// first, so any selected text is replaced.
        /// </summary>
        private void InsertIntegerFontStr(string strInsert)
        {
            int nOld = richTextBox1.SelectionStart;

            richTextBox1.SelectedText = strInsert;
            richTextBox1.Select(nOld, strInsert.Length);
            richTextBox1.SelectionFont = IntegerFont;

            richTextBox1.SelectionLength = 0;

            richTextBox1.SelectionStart += strInsert.Length;
            SetInputPosEditFont();
        }
        //在动态输入阶段调用
        private void SetInputPosEditFont()
        {
            if (richTextBox1.SelectionLength == 0)
            {
                richTextBox1.SelectionFont = EditFont;
                SetSelectionDefaultColor();
            }
        }
        private void SetSelectionIntegerFont()
        {
            richTextBox1.SelectionFont = IntegerFont;
        }
        private void SetSelectionEditFont()
        {
            richTextBox1.SelectionFont = EditFont;
        }
        /// <summary>
        /// The background colors set here and in SetSelectionIntegerColor are the markers
        /// FindColoredRange looks for, so changing either color means changing that scan too.
        /// </summary>
        private void SetSelectionEditColor()
        {
            richTextBox1.SelectionColor = Color.White;
            richTextBox1.SelectionBackColor = Color.DeepSkyBlue;
        }
        private void SetSelectionIntegerColor()
        {
            richTextBox1.SelectionColor = Color.White;
            richTextBox1.SelectionBackColor = Color.Black;
        }
        private void SetSelectionDefaultColor()
        {
            richTextBox1.SelectionColor = Color.Black;
            richTextBox1.SelectionBackColor = Color.White;
        }
        /// <summary>
        /// Deletes the text in SelRange after recording what the undo logic needs: whether the
        /// range ran up to the placeholder, whether edit text preceded it, whether it was the whole
        /// text, and whether a comma was expected to be added afterwards. An empty SelRange only
        /// resets those flags.
        /// </summary>
        private void DelSelection()
        {
            if (SelRange.Empty())
            {
                b_IfPopulateCommasWhenDel = false;

                b_IsSelBeforeAddaTag = false;
                b_IsSelAll = false;
                b_IsCutLeftEditFontBeforeAddaTag = false;
                return;
            }
            int BoxRealLen = GetBoxTextRealLength();
            if (SelRange.iRight == BoxRealLen - 1)
            {
                b_IsSelBeforeAddaTag = true;
                // For example, in "ab,cd," with SelRange 4..5 ("d,") both index 4 and index 3 are
                // edit text, so the flag becomes true.
                if (SelRange.iLeft > 0
                    && IsIndexCharEditFont(SelRange.iLeft)
                    && IsIndexCharEditFont(SelRange.iLeft - 1))
                {
                    b_IsCutLeftEditFontBeforeAddaTag = true;
                }
                else
                {
                    b_IsCutLeftEditFontBeforeAddaTag = false;
                }
            }
            else
            {
                b_IsSelBeforeAddaTag = false;
                b_IsCutLeftEditFontBeforeAddaTag = false;
            }
            // When everything is selected, IfNeedAddaTag runs before the deletion.
            if (SelRange.iLeft == 0 && SelRange.iRight == BoxRealLen - 1)
            {
                b_IsSelAll = true;
                b_IfPopulateCommasWhenDel = true;

                IfNeedAddaTag();
            }
            else
            {
                b_IsSelAll = false;
                // DelSelection calls this only with a non-empty SelRange.
                if (IsSelRangePopulateCommasWhenPaste())
                {
                    b_IfPopulateCommasWhenDel = true;
                }
                else
                {
                    b_IfPopulateCommasWhenDel = false;
                }
            }
            richTextBox1.Select(SelRange.iLeft, SelRange.Length());
            richTextBox1.SelectedText = "";
            SelRange.SetEmpty();

            SetInputPosEditFont();
        }
        /// <summary>
        /// Repaints SelRange in default colors and clears it, keeping the caret where it was; fonts
        /// are not touched.
        /// </summary>
        private void DisSelect()
        {
            if (SelRange.Empty())
            {
                return;
            }
            b_DisableSelectChange = true;
            int old = richTextBox1.SelectionStart;

            richTextBox1.Select(SelRange.iLeft, SelRange.Length());
            SetSelectionDefaultColor();
            SelRange.SetEmpty();

            richTextBox1.SelectionLength = 0;
            richTextBox1.SelectionStart = old;
            SetInputPosEditFont();
            b_DisableSelectChange = false;
            return;
        }
        /// <summary>
        /// Deletes a span and moves the caret to match: a caret before the span stays, a caret
        /// inside it moves to its start, and a caret after it moves left by Length. For example,
        /// removing 4 characters at 10 with the caret at 20 leaves it at 16.
        /// </summary>
        private void RemoveText(int iStart, int Length)
        {
            b_DisableSelectChange = true;
            int old = richTextBox1.SelectionStart;

            richTextBox1.Select(iStart, Length);
            richTextBox1.SelectedText = "";
            richTextBox1.SelectionLength = 0;
            if (old <= iStart)
            {
                richTextBox1.SelectionStart = old;
            }
            else if (old > iStart && old <= iStart + Length)
            {
                richTextBox1.SelectionStart = iStart;
            }
            else
            {
                richTextBox1.SelectionStart = old - Length;
            }
            SetInputPosEditFont();
            b_DisableSelectChange = false;
        }
        /// <summary>
        /// Only '\r' is tested, not '\n'.
        /// </summary>
        private bool IsLeftCharENTER()
        {
            int CurIBeamPos = richTextBox1.SelectionStart;

            if (CurIBeamPos == 0)
            {
                return false;
            }
            if (richTextBox1.Text[CurIBeamPos - 1] == '\r')
            {
                return true;
            }
            return false;
        }
        private bool IsRightCharENTER()
        {
            int CurIBeamPos = richTextBox1.SelectionStart;
            if (CurIBeamPos == richTextBox1.TextLength)
            {
                return false;
            }
            if (richTextBox1.Text[CurIBeamPos] == '\r')
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Compares only the size, which is the sole mark that separates the two fonts.
        /// </summary>
        private bool EqualEditFont()
        {
            if (richTextBox1.SelectionFont.Size == EditFont.Size)
            {
                return true;
            }
            return false;
        }
        private bool EqualIntegerFont()
        {
            if (richTextBox1.SelectionFont.Size == IntegerFont.Size)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Anything left of the caret that is not '\r' and not tag font counts as edit text, so an
        /// edit-font comma does too.
        /// </summary>
        private bool IsLeftCharEditFont()
        {
            int CurIBeamPos = richTextBox1.SelectionStart;
            if (CurIBeamPos == 0)
            {
                return false;
            }
            if (IsLeftCharENTER() || IsLeftCharIntegerFont())
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Probes the font of the character left of the caret by briefly selecting it, then
        /// restores the original start and length.
        /// </summary>
        private bool IsLeftCharIntegerFont()
        {
            if (IsLeftCharENTER())
            {
                return false;
            }
            b_DisableSelectChange = true;
            int oldSelStart = richTextBox1.SelectionStart;
            int oldSelLength = richTextBox1.SelectionLength;
            if (oldSelStart == 0)
            {
                b_DisableSelectChange = false;
                return false;
            }
            int newStart = oldSelStart - 1;
            richTextBox1.Select(newStart, 1);
            bool bret = EqualIntegerFont();
            richTextBox1.SelectionStart = oldSelStart;
            richTextBox1.SelectionLength = oldSelLength;
            b_DisableSelectChange = false;
            return bret;
        }
        /// <summary>
        /// Select(start, 1) leaves the start unchanged, so only the length needs restoring.
        /// </summary>
        private bool IsRightCharIntegerFont()
        {
            if (IsRightCharENTER())
            {
                return false;
            }
            b_DisableSelectChange = true;

            int oldSelStart = richTextBox1.SelectionStart;
            int oldSelLength = richTextBox1.SelectionLength;

            if (richTextBox1.SelectionStart == richTextBox1.TextLength)
            {
                b_DisableSelectChange = false;
                return false;
            }
            richTextBox1.Select(richTextBox1.SelectionStart, 1);
            bool bret = EqualIntegerFont();
            //no change oldSelStart
            richTextBox1.SelectionLength = oldSelLength;
            b_DisableSelectChange = false;
            return bret;
        }
        /// <summary>
        /// False for indexes outside the real text and for '\r'. As a side effect it resets the
        /// typing attributes through SetInputPosEditFont.
        /// </summary>
        private bool IsIndexCharIntegerFont(int i)
        {
            string strAll = GetRichText();
            if (i < 0 || i >= GetBoxTextRealLength() || strAll[i] == '\r')
            {
                return false;
            }
            b_DisableSelectChange = true;

            int oldSelStart = richTextBox1.SelectionStart;
            int oldSelLength = richTextBox1.SelectionLength;
            richTextBox1.Select(i, 1);
            bool bret = EqualIntegerFont();
            richTextBox1.SelectionStart = oldSelStart;
            richTextBox1.SelectionLength = oldSelLength;
            b_DisableSelectChange = false;
            this.SetInputPosEditFont();
            return bret;
        }
        private bool IsIndexCharEditFont(int i)
        {
            string strAll = GetRichText();
            if (i < 0 || i >= GetBoxTextRealLength() || strAll[i] == '\r')
            {
                return false;
            }
            b_DisableSelectChange = true;

            int oldSelStart = richTextBox1.SelectionStart;
            int oldSelLength = richTextBox1.SelectionLength;
            richTextBox1.Select(i, 1);
            bool bret = EqualEditFont();
            richTextBox1.SelectionStart = oldSelStart;
            richTextBox1.SelectionLength = oldSelLength;

            SetInputPosEditFont();
            b_DisableSelectChange = false;
            return bret;
        }
        private bool IsRightCharEditFont()
        {
            if (IsRightCharENTER() || IsRightCharIntegerFont())
            {
                return false;
            }
            return true;
        }
        private StrRange GetStrBeforeIBeam()
        {
            int CurIbeamPos = richTextBox1.SelectionStart;

            return GetStrAtIndex(CurIbeamPos - 1);
        }
        private StrRange GetStrAfterIBeam()
        {
            int CurIbeamPos = richTextBox1.SelectionStart;
            return GetStrAtIndex(CurIbeamPos);
        }
        /// <summary>
        /// Finds the comma-delimited entry around MidIndex: left to just after the previous ',' or
        /// '\n' (or index 0), right through the next ',' (or the last real character). For example,
        /// in "ab,cd,ef" index 4 gives "cd" with span 3..5. An index at or past the real end, or on
        /// '\n', gives an empty range with text "".
        /// </summary>
        private StrRange GetStrAtIndex(int MidIndex)
        {
            int BoxLen = GetBoxTextRealLength();
            if (MidIndex >= BoxLen || richTextBox1.Text[MidIndex] == '\n')
            {
                StrRange strNULL = new StrRange("", -1, -1);
                return strNULL;
            }
            string strAll = richTextBox1.Text;
            string strLeft = "";
            int i = MidIndex - 1;
            // Index 0 has nothing to its left, so the left part is just its own character.
            if (MidIndex == 0)
            {
                strLeft = string.Format("{0}", strAll[0]);
                i = 0;
            }
            else
            {
                while (i >= 0)
                {
                    if (strAll[i] == ',' || strAll[i] == '\n')
                    {
                        break;
                    }
                    i--;
                }
                if (i < 0)
                {
                    i = 0;
                    if (strAll[0] == ',')
                    {
                        StrRange strChar = new StrRange("", 0, 0);
                        return strChar;
                    }
                    else
                    {
                        strLeft = strAll.Substring(i, MidIndex - i + 1);
                    }
                }
                else
                {
                    i++;
                    strLeft = strAll.Substring(i, MidIndex - i + 1);
                }
            }

            string strRight = "";
            // When MidIndex is the comma itself, the left part already holds the whole entry; in
            // "ab,cd,ef" index 5 also gives "cd" with span 3..5.
            if (strAll[MidIndex] == ',')
            {
                string strRealString = "";
                if (strLeft != null)
                {
                    strRealString = strLeft.Trim(TrimChar);
                }
                StrRange strMaidenRange = new StrRange(strRealString,
                                         i,
                                         MidIndex);
                return strMaidenRange;
            }
            int j = MidIndex + 1;
            while (j < BoxLen && strAll[j] != ',')
            {
                j++;
            }
            // No comma before the real end: the entry runs to the last real character; in "ab,cd"
            // index 3 gives "cd" with span 3..4.
            if (j == BoxLen)
            {
                j = BoxLen - 1;
            }
            strRight = strAll.Substring(MidIndex + 1, j - MidIndex);

            string strResult = strLeft + strRight;
            string strBackRealText = "";
            if (strResult != null)
            {
                strBackRealText = strResult.Trim(TrimChar);
            }
            StrRange strRange = new StrRange(strBackRealText,
                                         i,
                                         j);
            return strRange;
        }
        /// <summary>
        /// Walks the committed tags from the start, parsing each once and jumping to its end, and
        /// returns the first whose trimmed text equals strInsert exactly, case included. When none
        /// matches, it returns an empty range whose strTag is strInsert. The native selection is
        /// restored.
        /// </summary>
        private StrRange FindAnIntegerTagInBox(string strInsert)
        {
            b_DisableSelectChange = true;
            int i_oldStart = richTextBox1.SelectionStart;
            int i_oldLength = richTextBox1.SelectionLength;

            int strLen = GetBoxTextRealLength();

            StrRange strRange = new StrRange();
            for (int i = 0; i < strLen; i++)
            {
                if (this.IsIndexCharIntegerFont(i))
                {
                    b_DisableSelectChange = true;
                    StrRange str_iRange = GetStrAtIndex(i);
                    if (str_iRange.strTag == strInsert)
                    {
                        b_DisableSelectChange = true;
                        richTextBox1.SelectionStart = i_oldStart;
                        richTextBox1.SelectionLength = i_oldLength;
                        strRange = str_iRange;
                        b_DisableSelectChange = false;
                        return strRange;
                    }
                    i = str_iRange.iRight;
                }
            }
            strRange.SetEmpty();
            strRange.strTag = strInsert;
            richTextBox1.SelectionStart = i_oldStart;
            richTextBox1.SelectionLength = i_oldLength;
            b_DisableSelectChange = false;
            return strRange;
        }
        /// <summary>
        /// Returns the range of every committed tag, in text order, with the native selection
        /// restored.
        /// </summary>
        private ArrayList FindAllIntegerTagsInBox()
        {
            b_DisableSelectChange = true;
            int i_oldStart = richTextBox1.SelectionStart;
            int i_oldLength = richTextBox1.SelectionLength;

            int strLen = GetBoxTextRealLength();

            ArrayList arrayRange = new ArrayList();
            for (int i = 0; i < strLen; i++)
            {
                if (this.IsIndexCharIntegerFont(i))
                {
                    b_DisableSelectChange = true;
                    StrRange str_iRange = GetStrAtIndex(i);
                    arrayRange.Add(str_iRange);
                    i = str_iRange.iRight;
                }
            }
            richTextBox1.SelectionStart = i_oldStart;
            richTextBox1.SelectionLength = i_oldLength;
            b_DisableSelectChange = false;
            return arrayRange;
        }
        /// <summary>
        /// True only when SelRange is exactly one committed tag plus its comma: every character
        /// before iRight is tag font and neither ',' nor '\n', and iRight is a tag-font ','. For
        /// example, "ab," at 0..2 passes, while "ab,cd," at 0..5 fails at index 2.
        /// </summary>
        private bool IsSelRangeIntegrFont()
        {
            if (SelRange.Empty())
            {
                return false;
            }
            b_DisableSelectChange = true;

            int i_oldStart = richTextBox1.SelectionStart;
            int i_oldLength = richTextBox1.SelectionLength;

            int i;
            for (i = SelRange.iLeft; i < SelRange.iRight; i++)
            {
                if (richTextBox1.Text[i] == ',' || richTextBox1.Text[i] == '\n')
                {
                    richTextBox1.SelectionLength = i_oldLength;
                    richTextBox1.SelectionStart = i_oldStart;
                    b_DisableSelectChange = false;
                    return false;
                }
                richTextBox1.Select(i, 1);
                if (!this.EqualIntegerFont())
                {
                    richTextBox1.SelectionLength = i_oldLength;
                    richTextBox1.SelectionStart = i_oldStart;
                    b_DisableSelectChange = false;
                    return false;
                }
            }
            richTextBox1.Select(i, 1);
            if (richTextBox1.Text[i] != ',' || !this.EqualIntegerFont())
            {
                richTextBox1.SelectionLength = i_oldLength;
                richTextBox1.SelectionStart = i_oldStart;
                b_DisableSelectChange = false;
                return false;
            }
            richTextBox1.SelectionLength = i_oldLength;
            richTextBox1.SelectionStart = i_oldStart;
            b_DisableSelectChange = false;
            return true;
        }
        /// <summary>
        /// For a non-empty SelRange, true when what follows the range is the end of the real text,
        /// a line break or a committed tag.
        /// </summary>
        private bool IsSelRangePopulateCommasWhenPaste()
        {
            int i_oldStart = richTextBox1.SelectionStart;
            int i_oldLength = richTextBox1.SelectionLength;
            int boxLen = GetBoxTextRealLength();
            string strAll = GetRichText();
            bool bret = false;
            if (SelRange.Empty())
            {
                if (i_oldStart == 0 || strAll[i_oldStart - 1] == '\r' || strAll[i_oldStart - 1] == '\n' || this.IsIndexCharIntegerFont(i_oldStart - 1))
                {
                    if (i_oldStart == boxLen || strAll[i_oldStart] == '\r' || strAll[i_oldStart] == '\n' || this.IsIndexCharIntegerFont(i_oldStart))
                    {
                        bret = true;
                    }
                }
                bret = false;
            }
            else
            {
                if (SelRange.iRight == boxLen - 1 || strAll[SelRange.iRight + 1] == '\r' || strAll[SelRange.iRight + 1] == '\n' || this.IsIndexCharIntegerFont(SelRange.iRight + 1))
                {
                    bret = true;
                }
                else
                {
                    bret = false;
                }
            }
            richTextBox1.SelectionStart = i_oldStart;
            richTextBox1.SelectionLength = i_oldLength;

            return bret;
        }
        /// <summary>
        /// Keeps the placeholder consistent with a collapsed caret. If it is present while the
        /// caret is inside the real text and SelRange does not reach the end, it is removed; a
        /// caret past the real end is pulled back. If it is absent while the caret is at the real
        /// end, it is appended, preceded by a comma when the last character is not ',' or '\r'.
        /// </summary>
        private void IfNeedAddaTag()
        {
            b_DisableSelectChange = true;

            int curIBeamPos = richTextBox1.SelectionStart;
            int BoxRealLen = GetBoxTextRealLength();

            bool bIsTag = this.IsBoxTextHasAddaTag();

            if (richTextBox1.SelectionLength == 0)
            {
                if (bIsTag == true)
                {
                    if (curIBeamPos < BoxRealLen && SelRange.iRight < BoxRealLen - 1)
                    {
                        this.RemoveText(BoxRealLen, strAddaTag.Length);
                    }
                    else if (curIBeamPos > BoxRealLen)
                    {
                        richTextBox1.SelectionStart = BoxRealLen;
                    }
                }
                else
                {
                    string strTemp = GetRichText();
                    if (curIBeamPos == BoxRealLen)
                    {
                        this.SetInputPosEditFont();
                        // For example, real text "abc" with the caret at 3 becomes "abc," plus the
                        // placeholder, with the caret at 4.
                        if (BoxRealLen > 0 && strTemp[BoxRealLen - 1] != ',' && strTemp[BoxRealLen - 1] != '\r')
                        {
                            richTextBox1.SelectedText += ",";
                            BoxRealLen = BoxRealLen + 1;
                            richTextBox1.SelectionStart = BoxRealLen;
                        }
                        this.InsertIntegerFontStr(strAddaTag);

                        b_DisableSelectChange = true;
                        richTextBox1.SelectionLength = 0;
                        richTextBox1.SelectionStart = BoxRealLen;
                        this.SetInputPosEditFont();
                    }
                }
            }
            b_DisableSelectChange = false;
        }
        /// <summary>
        /// Snaps a position that falls inside a committed tag forward to just after the tag's
        /// comma. Position 0 stays 0 and any position at or past the real end becomes the real
        /// length. For example, with tag "ab," at 0..2, position 1 moves to 3.
        /// </summary>
        private int GetCursorValidRight()
        {
            return this.GetCursorValidRight(richTextBox1.SelectionStart);
        }
        private int GetCursorValidRight(int mid)
        {
            int BoxRealLeg = this.GetBoxTextRealLength();
            if (mid == 0)
            {
                return 0;
            }
            if (mid >= BoxRealLeg)
            {
                return BoxRealLeg;
            }
            if (mid < BoxRealLeg && IsIndexCharIntegerFont(mid - 1) && richTextBox1.Text[mid - 1] != ',')
            {
                while (mid < BoxRealLeg && richTextBox1.Text[mid - 1] != ',')
                {
                    mid++;
                }
            }

            return mid;
        }

        private int GetCursorValidLeft()
        {
            return this.GetCursorValidLeft(richTextBox1.SelectionStart);
        }
        /// <summary>
        /// Snaps a position inside a committed tag back to the tag's start, stopping just after a
        /// ',' or '\n'. For example, with tag "ab," at 0..2, position 2 moves to 0.
        /// </summary>
        private int GetCursorValidLeft(int mid)
        {
            if (mid > 0 && IsIndexCharIntegerFont(mid - 1) && richTextBox1.Text[mid - 1] != ',' && richTextBox1.Text[mid - 1] != '\n')
            {
                while (mid > 0 && (richTextBox1.Text[mid - 1] != ',' && richTextBox1.Text[mid - 1] != '\n'))
                {
                    mid--;
                }
            }

            return mid;
        }
        #endregion

        #region 主要函数:Common Use
        /// <summary>
        /// Builds the final list from the whole text: split on commas, trimmed, cut to MAXTagLength
        /// and kept in first-seen order. Uncommitted edit text becomes a tag too. Entries equal to
        /// the placeholder (ignoring case) and exact repeats are dropped, so "a, b,,a,\r\nc" gives
        /// a, b and c.
        /// </summary>
        private StringCollection GetResult()
        {
            char[] ct = { ',' };
            string[] strTags = richTextBox1.Text.Split(ct, StringSplitOptions.RemoveEmptyEntries);
            StringCollection strCollect = new StringCollection();
            int splitlen = strTags.Length;
            for (int i = 0; i < splitlen; i++)
            {
                string sstr = strTags[i].Trim(TrimChar);
                if (sstr != "")
                {
                    string strReal;
                    if (sstr.Length > MAXTagLength)
                    {
                        strReal = sstr.Substring(0, MAXTagLength);
                    }
                    else
                    {
                        strReal = sstr;
                    }
                    // The duplicate test is case-sensitive, so "Tag" and "tag" are both kept.
                    if (strReal.ToLower() == strAddaTag.ToLower() || strCollect.Contains(strReal))
                    {
                        continue;
                    }
                    strCollect.Add(strReal);
                }
            }
            return strCollect;
        }
        /// <summary>
        /// Fills the list from the given ranges, checking items whose range is non-empty (tags
        /// already in the box) and leaving the others unchecked, then sizes the flyout, shows it at
        /// pos and returns focus to the text box so typing continues.
        /// </summary>
        private void ShowCheckedListBox(ArrayList strRangeList, Point pos)
        {
            b_DisableSelectChange = true;
            if (checkedListBox1.Items.Count > 0)
            {
                checkedListBox1.Items.Clear();
            }
            int ArrayLen = strRangeList.Count;
            b_CheckList_ItemCheck_Load = true;
            int i;
            for (i = 0; i < ArrayLen; i++)
            {
                StrRange index_R = (StrRange)strRangeList[i];
                checkedListBox1.Items.Add(index_R);
                if (index_R.Empty())
                {
                    checkedListBox1.SetItemChecked(i, false);
                }
                else
                {
                    checkedListBox1.SetItemChecked(i, true);
                }
            }
            b_CheckList_ItemCheck_Load = false;

            // Reset whenever the list is rebuilt; ItemCheck counts from zero for each new list.
            i_AddedDefinednums = 0;

            int CkLisBoxW = 0;
            int CkLisBoxH = checkedListBox1.ItemHeight;

            ArrayLen = checkedListBox1.Items.Count;
            for (i = 0; i < ArrayLen; i++)
            {
                string strTemp = checkedListBox1.Items[i].ToString();
                // Width is estimated as the number of characters times the item height, not
                // measured; for example, 12 characters with an ItemHeight of 15 give 180.
                int strTempLen = strTemp.Length * CkLisBoxH;

                if (CkLisBoxW < strTempLen)
                {
                    CkLisBoxW = strTempLen;
                }
            }
            int CkLisBoxHeight = CkLisBoxH * ArrayLen;
            // Widths up to 150 become 150 and anything wider becomes 180; beyond 180 an extra row
            // of height is added.
            if (CkLisBoxW <= 150)
            {
                CkLisBoxW = 150;
            }
            else if ((150 < CkLisBoxW) && (CkLisBoxW <= 180))
            {
                CkLisBoxW = 180;
            }
            else if (180 < CkLisBoxW)
            {
                CkLisBoxW = 180;
                CkLisBoxHeight += CkLisBoxH;//Preserving a whole space
            }

            // At most ten rows are shown; a longer list scrolls.
            if (CkLisBoxHeight > CkLisBoxH * 10)
            {
                CkLisBoxHeight = CkLisBoxH * 10;
            }

            checkedListBox1.ClientSize = new Size(CkLisBoxW, CkLisBoxHeight);
            FlyOut.Size = new Size(checkedListBox1.Size.Width, checkedListBox1.Size.Height);
            // set the location of the form to appear beneath
            FlyOut.DesktopLocation = pos;

            // Remembered so TagsEditorForm_Move can keep the flyout at the same offset when the
            // dialog moves.
            Pt_Distance.X = pos.X - this.Location.X;
            Pt_Distance.Y = pos.Y - this.Location.Y;
            FlyOut.Show();

            richTextBox1.Focus();
            b_IsShowCheckedListBox = true;

            b_DisableSelectChange = false;
        }

        private void HideCheckedListBox()
        {
            if (b_IsShowCheckedListBox)
            {
                checkedListBox1.Items.Clear();
                FlyOut.Hide();
                b_IsShowCheckedListBox = false;
                this.richTextBox1.Focus();
            }
        }
        #endregion

        #region -- 防止 CheckListBox 失去焦点 --  方案: 作为一个子Window,其删除由父Window的消失所决定
        /// <summary>
        /// Intentionally empty handler kept attached to MouseClick.
        /// </summary>
        private void checkedListBox1_MouseClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
        }
        /// <summary>
        /// Keyboard handling inside the list. Space is swallowed when nothing is selected, Return
        /// toggles the selected item and closes the list, Escape closes it, and Up and Down pass
        /// through a "no selection" state (-1) between the last and the first item.
        /// </summary>
        private void checkedListBox1_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.Space:
                    if (checkedListBox1.SelectedIndex == -1)
                    {
                        e.Handled = true;
                        return;
                    }
                    break;
                case Keys.Return:
                    {
                        int index = checkedListBox1.SelectedIndex;
                        if (index != -1)
                        {
                            bool bCheck = checkedListBox1.GetItemChecked(index);
                            checkedListBox1.SetItemChecked(index, !bCheck);
                        }
                        HideCheckedListBox();
                        break;
                    }
                case Keys.Escape:
                    this.HideCheckedListBox();
                    this.SetInputPosEditFont();
                    e.Handled = true;
                    break;
                case Keys.Down:
                    if (checkedListBox1.SelectedIndex == -1)
                    {
                        checkedListBox1.SelectedIndex = 0;
                        e.Handled = true;
                    }
                    else if (checkedListBox1.SelectedIndex == checkedListBox1.Items.Count - 1)
                    {
                        checkedListBox1.SelectedIndex = -1;
                        e.Handled = true;
                    }
                    break;
                case Keys.Up:
                    if (checkedListBox1.SelectedIndex == -1)
                    {
                        checkedListBox1.SelectedIndex = checkedListBox1.Items.Count - 1;
                        e.Handled = true;
                    }
                    else if (checkedListBox1.SelectedIndex == 0)
                    {
                        checkedListBox1.SelectedIndex = -1;
                        e.Handled = true;
                    }
                    break;
                default:
                    {
                        break;
                    }
            }
        }
        /// <summary>
        /// The check state has not changed yet when ItemCheck fires, so GetItemChecked returns the
        /// old state. Checking inserts the tag in tag font, replacing any edit text right of the
        /// caret; unchecking removes the tag from the box and puts the word being edited back as
        /// edit text.
        /// </summary>
        private void checkedListBox1_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            if (b_CheckList_ItemCheck_Load)
            {
                return;
            }
            b_DisableSelectChange = true;
            if (checkedListBox1.GetItemChecked(e.Index) == false)
            {
                i_AddedDefinednums++;
                if (IsRightCharEditFont())
                {
                    b_DisableSelectChange = true;

                    StrRange strA = GetStrAfterIBeam();

                    richTextBox1.Select(strA.iLeft, strA.Length());
                    richTextBox1.SelectedText = "";
                    StrRange strR = (StrRange)checkedListBox1.Items[e.Index];
                    this.InsertIntegerFontStr(strR.strTag + ",");
                }
                else
                {
                    b_DisableSelectChange = true;
                    StrRange strR = (StrRange)checkedListBox1.Items[e.Index];
                    this.InsertIntegerFontStr(strR.strTag + ",");
                }
                this.SetInputPosEditFont();
            }
            else
            {
                StrRange strR = (StrRange)checkedListBox1.Items[e.Index];
                // A non-empty range means the tag was already in the box when the list opened;
                // clearing the span marks it as removed.
                bool bIsRange = !strR.Empty();
                if (bIsRange)
                {
                    strR.SetEmpty();
                }
                else
                {
                    i_AddedDefinednums--;
                }
                // The tag is found again by its text because earlier insertions may have moved it.
                StrRange strDRange = this.FindAnIntegerTagInBox(strR.strTag);
                this.RemoveText(strDRange.iLeft, strDRange.Length());

                //order here is important!
                if (IsRightCharEditFont()) //update and add/remove strTag = strR_OnEdit.strTag!
                {
                    b_DisableSelectChange = true;
                    StrRange strA = GetStrAfterIBeam();

                    richTextBox1.Select(strA.iLeft, strA.Length());
                    richTextBox1.SelectedText = "";
                    this.InsertEditFontStr(strR_OnEdit.strTag + ",");
                    // Leaves the caret just before the comma that was inserted with the restored
                    // word.
                    richTextBox1.SelectionStart -= 1;
                }
                else if (!bIsRange && i_AddedDefinednums == 0)
                {
                    this.InsertEditFontStr(strR_OnEdit.strTag + ",");
                    richTextBox1.SelectionStart -= 1;
                }
            }
            this.IfNeedAddaTag();

            // The caret may have moved, so the flyout is placed under it again and the offset used
            // by TagsEditorForm_Move is updated.
            FlyOut.DesktopLocation = GetPosForCheckListBox();
            Pt_Distance.X = FlyOut.DesktopLocation.X - this.Location.X;
            Pt_Distance.Y = FlyOut.DesktopLocation.Y - this.Location.Y;

            b_DisableSelectChange = false;
        }
        /// <summary>
        /// Previews the highlighted suggestion: when edit text lies right of the caret, the entry
        /// before the caret is replaced with the item's text in EditFont, or with strR_OnEdit when
        /// the highlight is cleared to -1. The caret ends before the trailing comma.
        /// </summary>
        private void checkedListBox1_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            b_DisableSelectChange = true;

            if (IsRightCharEditFont())
            {
                b_DisableSelectChange = true;
                int index = checkedListBox1.SelectedIndex;
                if (index != -1)
                {
                    StrRange strR = (StrRange)checkedListBox1.Items[index];
                    StrRange strA = GetStrBeforeIBeam();

                    richTextBox1.Select(strA.iLeft, strA.Length());
                    richTextBox1.SelectedText = "";
                    this.InsertEditFontStr(strR.strTag + ",");
                    b_DisableSelectChange = true;
                    richTextBox1.SelectionLength = 0;
                    richTextBox1.SelectionStart -= 1;
                }
                else
                {
                    StrRange strA = GetStrBeforeIBeam();
                    richTextBox1.Select(strA.iLeft, strA.Length());
                    richTextBox1.SelectedText = "";
                    this.InsertEditFontStr(strR_OnEdit.strTag + ",");
                    b_DisableSelectChange = true;
                    richTextBox1.SelectionLength = 0;
                    richTextBox1.SelectionStart -= 1;
                }
            }
            b_DisableSelectChange = false;
        }
        private void checkedListBox1_GotFocus(object sender, System.EventArgs e)
        {
            b_IsCheckListFocus = true;
        }
        private void checkedListBox1_LostFocus(object sender, System.EventArgs e)
        {
            b_IsCheckListFocus = false;
        }
        #endregion

        #region -- RichBoxTagsBox EVENT DEFINITION --
        /// <summary>
        /// Builds the controls from the form's resources and wires every handler; strAddaTag is
        /// read from the "AddaTagText" resource at the end, before the constructor calls
        /// InitialTags.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TagsEditorForm));
            this.BTN_OK = new System.Windows.Forms.Button();
            this.BTN_Cancel = new System.Windows.Forms.Button();
            this.Name_Label = new System.Windows.Forms.Label();
            this.Tag_Label = new System.Windows.Forms.Label();
            this.MacroNameLabel = new System.Windows.Forms.Label();
            this.richTextBox1 = new TagsEditorForm.RichTextBoxEx();

            this.EditContextMenu = new System.Windows.Forms.ContextMenu();

            this.menuItem_Edit = new System.Windows.Forms.MenuItem();
            this.menuItem_separator1 = new System.Windows.Forms.MenuItem();
            this.menuItem_Undo = new System.Windows.Forms.MenuItem();
            this.menuItem_separator2 = new System.Windows.Forms.MenuItem();
            this.menuItem_Cut = new System.Windows.Forms.MenuItem();
            this.menuItem_Copy = new System.Windows.Forms.MenuItem();
            this.menuItem_Paste = new System.Windows.Forms.MenuItem();
            this.menuItem_Delete = new System.Windows.Forms.MenuItem();
            this.menuItem_separator3 = new System.Windows.Forms.MenuItem();
            this.menuItem_SelectAll = new System.Windows.Forms.MenuItem();


            this.checkedListBox1 = new System.Windows.Forms.CheckedListBox();
            this.FlyOut = new System.Windows.Forms.Form();

            this.FlyOut.SuspendLayout();
            this.SuspendLayout();
            // 
            // BTN_OK
            // 
            resources.ApplyResources(this.BTN_OK, "BTN_OK");
            this.BTN_OK.Name = "BTN_OK";
            this.BTN_OK.Text = resources.GetString("BTN_OK.Text");
            this.BTN_OK.UseVisualStyleBackColor = true;
            this.BTN_OK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // BTN_Cancel
            // 
            resources.ApplyResources(this.BTN_Cancel, "BTN_Cancel");
            this.BTN_Cancel.Name = "BTN_Cancel";
            this.BTN_Cancel.Text = resources.GetString("BTN_Cancel.Text");
            this.BTN_Cancel.UseVisualStyleBackColor = true;
            this.BTN_Cancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // Name_Label
            // 
            resources.ApplyResources(this.Name_Label, "Name_Label");
            this.Name_Label.Name = "Name_Label";
            this.Name_Label.Text = resources.GetString("Name_Label.Text");
            // 
            // Tag_Label
            // 
            resources.ApplyResources(this.Tag_Label, "Tag_Label");
            this.Tag_Label.Name = "Tag_Label";
            this.Tag_Label.Text = resources.GetString("Tag_Label.Text");
            // 
            // MacroNameLabel
            // 
            resources.ApplyResources(this.MacroNameLabel, "MacroNameLabel");
            this.MacroNameLabel.Name = "MacroNameLabel";
            // 
            // richTextBox1
            // 
            this.richTextBox1.BackColor = System.Drawing.SystemColors.Window;
            this.richTextBox1.ContextMenu = this.EditContextMenu;
            resources.ApplyResources(this.richTextBox1, "richTextBox1");
            this.richTextBox1.Name = "richTextBox1";
            this.richTextBox1.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_MouseDoubleClick);
            this.richTextBox1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_MouseClick);
            this.richTextBox1.SelectionChanged += new System.EventHandler(this.richTextBox1_SelectionChanged);
            this.richTextBox1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_MouseUp);
            this.richTextBox1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.richTextBox1_KeyDown);
            this.richTextBox1.MouseMove += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_MouseMove);
            this.richTextBox1.MouseLeave += new System.EventHandler(this.richTextBox1_MouseLeave);
            this.richTextBox1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.richTextBox1_KeyPress);
            this.richTextBox1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.richTextBox1_KeyUp);
            this.richTextBox1.TextChanged += new System.EventHandler(this.richTextBox1_TextChanged);
            this.richTextBox1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_MouseDown);
            #region EditContextMenu
            this.EditContextMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] { this.menuItem_Edit, this.menuItem_separator1, this.menuItem_Undo, this.menuItem_separator2, this.menuItem_Cut, this.menuItem_Copy, this.menuItem_Paste, this.menuItem_Delete, this.menuItem_separator3, this.menuItem_SelectAll });
            this.EditContextMenu.Popup += new System.EventHandler(this.EditContextMenu_Popup);
            // 
            // menuItem_Edit
            // 
            this.menuItem_Edit.Index = 0;
            resources.ApplyResources(this.menuItem_Edit, "menuItem_Edit");
            this.menuItem_Edit.Text = resources.GetString("menuItem_Edit.Text");
            this.menuItem_Edit.Click += new System.EventHandler(this.menuItem_Edit_Click);
            // 
            // menuItem_separator1
            // 
            this.menuItem_separator1.Index = 1;
            resources.ApplyResources(this.menuItem_separator1, "menuItem_separator1");
            // 
            // menuItem_Undo
            // 
            this.menuItem_Undo.Index = 2;
            resources.ApplyResources(this.menuItem_Undo, "menuItem_Undo");
            this.menuItem_Undo.Text = resources.GetString("menuItem_Undo.Text");
            this.menuItem_Undo.Click += new System.EventHandler(this.menuItem_Undo_Click);
            // 
            // menuItem_separator2
            // 
            this.menuItem_separator2.Index = 3;
            resources.ApplyResources(this.menuItem_separator2, "menuItem_separator2");
            // 
            // menuItem_Cut
            // 
            this.menuItem_Cut.Index = 4;
            resources.ApplyResources(this.menuItem_Cut, "menuItem_Cut");
            this.menuItem_Cut.Text = resources.GetString("menuItem_Cut.Text");
            this.menuItem_Cut.Click += new System.EventHandler(this.menuItem_Cut_Click);
            // 
            // menuItem_Copy
            // 
            this.menuItem_Copy.Index = 5;
            resources.ApplyResources(this.menuItem_Copy, "menuItem_Copy");
            this.menuItem_Copy.Text = resources.GetString("menuItem_Copy.Text");
            this.menuItem_Copy.Click += new System.EventHandler(this.menuItem_Copy_Click);
            // 
            // menuItem_Paste
            // 
            this.menuItem_Paste.Index = 6;
            resources.ApplyResources(this.menuItem_Paste, "menuItem_Paste");
            this.menuItem_Paste.Text = resources.GetString("menuItem_Paste.Text");
            this.menuItem_Paste.Click += new System.EventHandler(this.menuItem_Paste_Click);
            //
            //Delete,SelectAll
            this.menuItem_Delete.Index = 7;
            resources.ApplyResources(this.menuItem_Delete, "menuItem_Delete");
            this.menuItem_Delete.Text = resources.GetString("menuItem_Delete.Text");
            this.menuItem_Delete.Click += new System.EventHandler(this.menuItem_Delete_Click);

            this.menuItem_separator3.Index = 8;
            resources.ApplyResources(this.menuItem_separator3, "menuItem_separator3");

            this.menuItem_SelectAll.Index = 9;
            resources.ApplyResources(this.menuItem_SelectAll, "menuItem_SelectAll");
            this.menuItem_SelectAll.Text = resources.GetString("menuItem_SelectAll.Text");
            this.menuItem_SelectAll.Click += new System.EventHandler(this.menuItem_SelectAll_Click);
            #endregion

            // 
            //FlyOut
            // 
            this.checkedListBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.checkedListBox1, "checkedListBox1");
            this.checkedListBox1.Name = "checkedListBox1";
            this.checkedListBox1.ThreeDCheckBoxes = true;
            this.checkedListBox1.UseCompatibleTextRendering = true;
            this.checkedListBox1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.checkedListBox1_MouseClick);
            this.checkedListBox1.SelectedIndexChanged += new System.EventHandler(this.checkedListBox1_SelectedIndexChanged);
            this.checkedListBox1.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.checkedListBox1_ItemCheck);
            this.checkedListBox1.LostFocus += new System.EventHandler(this.checkedListBox1_LostFocus);
            this.checkedListBox1.GotFocus += new System.EventHandler(this.checkedListBox1_GotFocus);
            this.checkedListBox1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.checkedListBox1_KeyDown);
            resources.ApplyResources(this.FlyOut, "FlyOut");
            this.FlyOut.Owner = this;
            this.FlyOut.ControlBox = false;
            this.FlyOut.Controls.Add(this.checkedListBox1);
            this.FlyOut.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.FlyOut.MaximizeBox = false;
            this.FlyOut.MinimizeBox = false;
            this.FlyOut.Name = "FlyOut";
            this.FlyOut.ShowIcon = false;
            this.FlyOut.ShowInTaskbar = false;
            this.FlyOut.TopMost = false;

            // 
            // TagsEditorForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.richTextBox1);
            this.Controls.Add(this.MacroNameLabel);
            this.Controls.Add(this.Tag_Label);
            this.Controls.Add(this.Name_Label);
            this.Controls.Add(this.BTN_Cancel);
            this.Controls.Add(this.BTN_OK);


            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "TagsEditorForm";
            this.Text = resources.GetString("$this.Text");
            this.ShowInTaskbar = false;
            this.Shown += new System.EventHandler(this.TagsEditorForm_Shown);
            this.Move += new System.EventHandler(this.TagsEditorForm_Move);
            this.FlyOut.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.TagsEditorForm_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.TagsEditorForm_KeyDown);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.TagsEditorForm_MouseDown);


            strAddaTag = resources.GetString("AddaTagText");

        }
        /// <summary>
        /// A left press without Shift clears the old highlight. A press at or past the real end
        /// moves the caret to the real end and makes sure the placeholder is there; a press inside
        /// a committed tag highlights the whole tag and places the caret after it. The position
        /// left is recorded as the selection anchor.
        /// </summary>
        private void richTextBox1_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (b_IsShowCheckedListBox)
            {
                HideCheckedListBox();
            }
            if (e.Button == MouseButtons.Left)
            {
                if (!b_IsShiftKeyDown)
                {
                    b_IsMouseDown = true;

                    int cur_MouseDownPos = richTextBox1.SelectionStart;
                    if (!SelRange.Empty())
                    {
                        DisSelect();
                    }

                    int BoxLength = GetBoxTextRealLength();
                    if (cur_MouseDownPos >= BoxLength)
                    {
                        if (!IsBoxTextHasAddaTag())
                        {
                            this.InsertIntegerFontStr(strAddaTag);
                        }
                        richTextBox1.SelectionLength = 0;
                        richTextBox1.SelectionStart = BoxLength;
                        this.SetInputPosEditFont();

                        i_MouseDownPos = BoxLength;
                        b_DisableSelectChange = false;
                        return;
                    }
                    // Not applied right after a comma, so a click between two tags does not select
                    // the tag on the left.
                    if (cur_MouseDownPos > 0 && cur_MouseDownPos < BoxLength && GetRichText()[cur_MouseDownPos - 1] != ','
                        && IsLeftCharIntegerFont() == true)
                    {
                        b_DisableSelectChange = true;
                        StrRange strTG = this.GetStrBeforeIBeam();

                        richTextBox1.Select(strTG.iLeft, strTG.Length());
                        this.SetSelectionIntegerColor();
                        richTextBox1.SelectionLength = 0;
                        richTextBox1.SelectionStart = strTG.iRight + 1;
                        b_DisableSelectChange = false;

                        this.SelRange.iLeft = strTG.iLeft;
                        this.SelRange.iRight = strTG.iRight;
                        this.IfNeedAddaTag();
                    }
                    i_MouseDownPos = richTextBox1.SelectionStart;
                }
                else
                {
                    // Shift+click: the native selection is collapsed and then set back with
                    // b_IsMouseShift_Select on, so that SelectionChanged extends the highlight
                    // from the anchor, and is then collapsed again.
                    int len = richTextBox1.SelectionLength;
                    if (len > 0)
                    {
                        b_IsMouseShift_Select = true;
                        b_DisableSelectChange = true;
                        richTextBox1.SelectionLength = 0;
                        b_DisableSelectChange = false;
                        if (SelRange.Empty())
                        {
                            i_MouseDownPos = i_LastSelStartAtShift;
                        }
                        richTextBox1.SelectionLength = len;
                        b_IsMouseShift_Select = false;
                        richTextBox1.SelectionLength = 0;
                    }
                }

                // A press that follows a double click moves the caret to the character under the
                // pointer. Tick counts are masked to non-negative values, and so is their
                // difference, so the elapsed time stays right across a wrap: a last value of
                // 2147483000 and a new value of 100 give 748 ms.
                if (LastDClickTime != -1 && LastDClickTime >= 0)
                {
                    int MouseClickMillSenconds = Environment.TickCount & int.MaxValue;
                    int ClickDistanceTime = (MouseClickMillSenconds - LastDClickTime) & int.MaxValue;
                    if (ClickDistanceTime >= 0 && ClickDistanceTime <= SystemInformation.DoubleClickTime)
                    {
                        int pos = richTextBox1.GetCharIndexFromPosition(e.Location);

                        richTextBox1.SelectionLength = 0;
                        richTextBox1.SelectionStart = pos;
                    }
                    LastDClickTime = -1;
                }
            }
        }
        /// <summary>
        /// Records the time for MouseDown. A double click past the real end puts the caret at the
        /// real end. On a committed tag it turns the tag back into edit text, keeping the caret
        /// there; anywhere else the selection the control made is highlighted as SelRange and
        /// collapsed.
        /// </summary>
        private void richTextBox1_MouseDoubleClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            LastDClickTime = Environment.TickCount & int.MaxValue;

            int MouseTChar = richTextBox1.GetCharIndexFromPosition(e.Location);

            int BoxRealLen = this.GetBoxTextRealLength();
            if (MouseTChar >= BoxRealLen)
            {
                this.richTextBox1.SelectionStart = BoxRealLen;
                return;
            }
            if (MouseTChar >= 0 && MouseTChar < BoxRealLen && this.IsIndexCharIntegerFont(MouseTChar))
            {
                b_DisableSelectChange = true;
                richTextBox1.SelectionStart = MouseTChar;
                StrRange strCurTextRange = this.GetStrAfterIBeam();
                richTextBox1.Select(strCurTextRange.iLeft, strCurTextRange.Length());

                this.SetSelectionEditFont();
                this.SetSelectionDefaultColor();
                this.richTextBox1.SelectionLength = 0;
                this.richTextBox1.SelectionStart = MouseTChar;
                b_DisableSelectChange = false;
                return;
            }

            // Whatever the control selected on the double click becomes SelRange, painted as edit
            // highlight, with the caret placed after it.
            this.SetSelectionEditColor();
            this.SelRange.iLeft = this.richTextBox1.SelectionStart;
            this.SelRange.iRight = this.richTextBox1.SelectionStart + this.richTextBox1.SelectionLength - 1;
            this.richTextBox1.SelectionLength = 0;
            this.richTextBox1.SelectionStart = this.SelRange.iRight + 1;
        }
        /// <summary>
        /// Collapses any native selection left by a click; the visible selection comes from the
        /// highlight colors only.
        /// </summary>
        private void richTextBox1_MouseClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            richTextBox1.SelectionLength = 0;
        }
        /// <summary>
        /// Marks a drag once the button is held while moving; i_IsMouseSelecting_Begin goes from 0
        /// to 1 only on the first move.
        /// </summary>
        private void richTextBox1_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (b_IsMouseDown)
            {
                b_IsMouseSelecting = true;
                if (i_IsMouseSelecting_Begin == 0)
                {
                    i_IsMouseSelecting_Begin = 1;
                }
            }
        }
        private void richTextBox1_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            b_IsMouseDown = false;
            b_IsMouseSelecting = false;
            i_IsMouseSelecting_Begin = 0;
        }
        private void richTextBox1_MouseLeave(object sender, System.EventArgs e)
        {
            b_IsMouseDown = false;
            b_IsMouseSelecting = false;
            i_IsMouseSelecting_Begin = 0;
        }
        /// <summary>
        /// Chooses how many undo steps reverse typing or pasting over a highlight, from the flags
        /// DelSelection recorded: FOUR for the whole text, FIVE or FOUR when the range reached the
        /// placeholder (depending on edit text before it), TRIPLE when a comma was expected,
        /// otherwise TWO.
        /// </summary>
        private void SetUndoTimesForValidInput()
        {
            if (b_IsSelAll == true)
            {
                LastNeedUndos = NeedUndoTimes.FOUR;
            }
            else if (b_IsSelBeforeAddaTag == true && b_IsCutLeftEditFontBeforeAddaTag == true)
            {
                LastNeedUndos = NeedUndoTimes.FIVE;
            }
            else if (b_IsSelBeforeAddaTag == true && b_IsCutLeftEditFontBeforeAddaTag == false)
            {
                LastNeedUndos = NeedUndoTimes.FOUR;
            }
            else if (b_IfPopulateCommasWhenDel == true)
            {
                LastNeedUndos = NeedUndoTimes.TRIPLE;
            }
            else
            {
                LastNeedUndos = NeedUndoTimes.TWO;
            }
        }
        #region -- richTextBox1_KeyPress :Effect the integrity of string by given a string! --
        /// <summary>
        /// Filters typed characters before the box inserts them. Highlighted text is deleted first,
        /// with suggestions held back. A character is refused while Ctrl is down or when the edit
        /// word at the caret is already MAXTagLength long; spaces and commas get the extra rules
        /// below.
        /// </summary>
        private void richTextBox1_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {

            if (b_IsCtrlKeyDown == true)
            {
                e.Handled = true;
                return;
            }

            bool bSelRangeNotEmpty = !SelRange.Empty();

            if (!SelRange.Empty())
            {
                this.b_DisableShowCheckListBox = true;
            }

            DelSelection();

            this.b_DisableShowCheckListBox = false;

            string oldString = GetRichText();
            int oldSelStart = richTextBox1.SelectionStart;

            int BoxRealLen = GetBoxTextRealLength();
            // The length check applies only when the caret sits in edit text that is not at a line
            // break and the key is not a comma.
            if (oldSelStart < BoxRealLen && this.IsIndexCharIntegerFont(oldSelStart) == false && oldString[oldSelStart] != '\r'
                && e.KeyChar != ',')
            {
                StrRange strT = this.GetStrAtIndex(oldSelStart);
                // One is subtracted for the entry's trailing comma; a 256-character word plus its
                // comma gives 256, which reaches the limit.
                int CharLen = strT.Length() - 1;

                if (CharLen >= this.MAXTagLength)
                {
                    this.SetInputPosEditFont();
                    e.Handled = true;
                    LastNeedUndos = NeedUndoTimes.DEFAULT;
                    return;
                }
            }
            this.SetInputPosEditFont();
            switch (e.KeyChar)
            {
                case ' ': //32
                    {
                        // A space is refused in an empty box and right before a tag or a line
                        // break, so it cannot start an entry there.
                        if (oldString == string.Empty || this.IsRightCharIntegerFont() || this.IsRightCharENTER())
                        {
                            LastNeedUndos = NeedUndoTimes.DEFAULT;
                            e.Handled = true;
                        }
                        else
                        {
                            if (bSelRangeNotEmpty)
                            {
                                SetUndoTimesForValidInput();
                            }
                            else
                            {
                                LastNeedUndos = NeedUndoTimes.DEFAULT;
                            }
                            b_DisableTestTextEdited = true;
                            b_IsTextEdited = true;
                            return;
                        }
                    }
                    break;
                case ',':
                    {
                        // Typing ',' just before an existing comma moves the caret past it instead
                        // of doubling it.
                        if (oldString[oldSelStart] == ',')
                        {
                            richTextBox1.SelectionStart += 1;
                            e.Handled = true;
                        }
                        else if (oldSelStart == 0 || oldString[oldSelStart - 1] == ',' || this.IsLeftCharIntegerFont() || this.IsRightCharIntegerFont())
                        {
                            e.Handled = true;
                        }
                        else
                        {
                            StrRange CurStrRange = GetStrAfterIBeam();
                            string CurrString = CurStrRange.strTag.Trim(TrimChar);
                            // A comma after an entry that is only blank removes that entry instead
                            // of inserting.
                            if (CurrString == "")
                            {
                                RemoveText(CurStrRange.iLeft, CurStrRange.Length());
                                e.Handled = true;
                            }
                            else
                            {
                                if (bSelRangeNotEmpty)
                                {
                                    LastNeedUndos = NeedUndoTimes.TWO;
                                    return;
                                }
                                LastNeedUndos = NeedUndoTimes.DEFAULT;
                                return;
                            }
                        }
                        LastNeedUndos = NeedUndoTimes.DEFAULT;
                        break;
                    }
                default:
                    {
                        if (bSelRangeNotEmpty)
                        {
                            SetUndoTimesForValidInput();
                        }
                        else
                        {
                            LastNeedUndos = NeedUndoTimes.DEFAULT;
                        }
                        b_DisableTestTextEdited = true;
                        b_IsTextEdited = true;
                        return;
                    }
            }
        }
        #endregion
        #region 键入一些诸如Delete,Backspace等
        //考虑退格键,删除键 以及添加"," 影响BoundingBox
        private void richTextBox1_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Handles keys before the box applies its default action; setting e.Handled keeps that
            // default action from running.
            int iBeam = richTextBox1.SelectionStart;
            int BoxRealLen = GetBoxTextRealLength();
            string strOld = GetRichText();
            switch (e.KeyCode)
            {
                case Keys.Delete:
                    {
                        if (!SelRange.Empty())
                        {
                            this.DelSelection();
                            b_IfPopulateCommasWhenDel = false;
                            LastNeedUndos = NeedUndoTimes.DEFAULT;
                            e.Handled = true;
                            return;
                        }
                        LastNeedUndos = NeedUndoTimes.DEFAULT;
                        // Delete at or after the last real character is refused, which protects
                        // the final comma and the placeholder. For example, with "ab," and the
                        // caret at 2, BoxRealLen is 3 and 2 is not less than 2.
                        if (iBeam >= BoxRealLen - 1)
                        {
                            e.Handled = true;
                            return;
                        }
                        if (strOld[iBeam] == ',')
                        {
                            // A comma may be deleted only when it does not join two entries: at
                            // the start or after another comma or a line break.
                            if (iBeam == 0 || strOld[iBeam - 1] == ',' || strOld[iBeam - 1] == '\r' || strOld[iBeam - 1] == '\n')
                            {
                                b_DisableTestTextEdited = true;
                                b_IsTextEdited = true;

                            }
                            else
                            {
                                e.Handled = true;
                            }
                        }
                        else if (this.IsRightCharIntegerFont())
                        {
                            StrRange strR = this.GetStrAfterIBeam();
                            RemoveText(strR.iLeft, strR.Length());
                            b_IsTextEdited = true;
                            e.Handled = true;
                        }
                        else
                        {
                            b_DisableTestTextEdited = true;
                            b_IsTextEdited = true;
                        }
                        break;
                    }
                // Ctrl shortcuts are routed to this form's own operations; without Ctrl the letter
                // falls through to KeyPress as normal text.
                case Keys.A:
                    {
                        if (e.Control == false)
                        {
                            break;
                        }
                        SelectAllOperation();
                        e.Handled = true;
                        break;
                    }
                case Keys.C:
                    {
                        if (e.Control == false)
                        {
                            break;
                        }
                        this.CopyOperation();
                        e.Handled = true;
                        break;
                    }
                case Keys.X:
                    {
                        if (e.Control == false)
                        {
                            break;
                        }
                        this.CutOperation();
                        e.Handled = true;
                        break;
                    }
                case Keys.V:
                    {
                        if (e.Control == false)
                        {
                            break;
                        }
                        this.PasteOperation();
                        e.Handled = true;
                        break;
                    }
                case Keys.Z:
                    {
                        if (e.Control == false)
                        {
                            break;
                        }
                        this.UndoOperation();
                        e.Handled = true;
                        break;
                    }
                case Keys.Left:
                    {
                        if (b_IsShowCheckedListBox)
                        {
                            HideCheckedListBox();
                        }
                        // Shift+Left grows the highlight leftwards while the caret is at or left
                        // of its start, and otherwise shrinks it from the right; committed tags
                        // are taken or released whole.
                        if (e.Shift)
                        {
                            if (iBeam == 0)
                            {
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = 0;
                                e.Handled = true;
                                break;
                            }
                            b_DisableSelectChange = true;
                            if (SelRange.Empty() || iBeam <= SelRange.iLeft)
                            {
                                if (SelRange.Empty())
                                {
                                    // A new selection starts empty at the caret (iRight = iLeft -
                                    // 1) with the caret as anchor; the decrement below makes it
                                    // one character.
                                    SelRange.iLeft = iBeam;
                                    SelRange.iRight = iBeam - 1;
                                    i_MouseDownPos = iBeam;
                                }
                                SelRange.iLeft--;
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = SelRange.iLeft;
                                // If the new leftmost character belongs to a tag, the highlight is
                                // extended to the tag's start.
                                if (IsRightCharIntegerFont()) //Test CentreiBeam At ','
                                {
                                    b_DisableSelectChange = true;
                                    StrRange strR = this.GetStrAfterIBeam();
                                    richTextBox1.Select(strR.iLeft, strR.Length());
                                    SetSelectionIntegerColor();
                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = strR.iLeft;
                                    SelRange.iLeft = strR.iLeft;
                                }
                                else
                                {
                                    b_DisableSelectChange = true;
                                    richTextBox1.Select(SelRange.iLeft, 1);
                                    SetSelectionEditColor();
                                    richTextBox1.SelectionLength = 0;
                                }
                            }

                            else if (iBeam > SelRange.iRight)
                            {
                                // Shrinking from the right releases a whole tag at once; when the
                                // caret returns to the anchor the selection is cleared.
                                if (IsIndexCharIntegerFont(SelRange.iRight))
                                {
                                    b_DisableSelectChange = true;
                                    StrRange strR = GetStrAtIndex(SelRange.iRight);
                                    richTextBox1.Select(strR.iLeft, strR.Length());
                                    SetSelectionDefaultColor();
                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = strR.iLeft;
                                    SelRange.iRight = strR.iLeft - 1;
                                    if (richTextBox1.SelectionStart == i_MouseDownPos)
                                    {
                                        SelRange.SetEmpty();
                                    }
                                }
                                else
                                {
                                    b_DisableSelectChange = true;
                                    richTextBox1.Select(SelRange.iRight, 1);
                                    SetSelectionDefaultColor();
                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = SelRange.iRight;
                                    SelRange.iRight -= 1;
                                    if (richTextBox1.SelectionStart == i_MouseDownPos)
                                    {
                                        SelRange.SetEmpty();
                                    }
                                }
                                this.IfNeedAddaTag();
                            }
                            b_DisableSelectChange = false;
                            e.Handled = true;
                            break;
                        }
                        else if (!SelRange.Empty())
                        {
                            // Left without Shift on a highlight collapses it to its start.
                            richTextBox1.SelectionStart = SelRange.iLeft;
                            DisSelect();
                            e.Handled = true;
                            this.IfNeedAddaTag();
                            break;
                        }
                        else if (richTextBox1.SelectionLength == 0 && IsLeftCharIntegerFont() && strOld[iBeam - 1] == ',')
                        {
                            iBeam -= 1;
                            while (iBeam > 0 && strOld[iBeam - 1] != ',' && strOld[iBeam - 1] != '\r')
                            {
                                iBeam--;
                            }
                            richTextBox1.SelectionStart = iBeam;
                            e.Handled = true;
                            break;
                        }
                        break;
                    }
                case Keys.Right:
                    {
                        if (b_IsShowCheckedListBox)
                        {
                            HideCheckedListBox();
                        }

                        // Shift+Right mirrors Shift+Left: it grows the highlight rightwards past
                        // its end and shrinks it from the left when the caret is at its start.
                        if (e.Shift)
                        {
                            if (iBeam >= BoxRealLen)
                            {
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = BoxRealLen;
                                e.Handled = true;
                                break;
                            }
                            b_DisableSelectChange = true;
                            if (SelRange.Empty() || iBeam > SelRange.iRight)
                            {
                                if (SelRange.Empty())
                                {
                                    SelRange.iLeft = iBeam;
                                    SelRange.iRight = iBeam - 1;
                                    i_MouseDownPos = iBeam;
                                }
                                SelRange.iRight++;
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = SelRange.iRight + 1;
                                if (IsIndexCharIntegerFont(SelRange.iRight))
                                {
                                    b_DisableSelectChange = true;
                                    StrRange strR = GetStrAtIndex(SelRange.iRight);
                                    richTextBox1.Select(strR.iLeft, strR.Length());
                                    SetSelectionIntegerColor();
                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = strR.iRight + 1;
                                }
                                else
                                {
                                    b_DisableSelectChange = true;
                                    richTextBox1.Select(SelRange.iRight, 1);
                                    SetSelectionEditColor();
                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = SelRange.iRight + 1;
                                }
                                // iRight is taken from the caret so a tag taken whole is fully
                                // included.
                                SelRange.iRight = richTextBox1.SelectionStart - 1;
                            }

                            else if (iBeam == SelRange.iLeft)
                            {
                                if (IsIndexCharIntegerFont(SelRange.iLeft))
                                {
                                    b_DisableSelectChange = true;
                                    StrRange strR = GetStrAtIndex(SelRange.iLeft);
                                    richTextBox1.Select(strR.iLeft, strR.Length());

                                    SetSelectionDefaultColor();

                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = strR.iRight + 1;
                                    SelRange.iLeft = strR.iRight + 1;
                                    if (richTextBox1.SelectionStart == i_MouseDownPos)
                                    {
                                        SelRange.SetEmpty();
                                    }
                                }
                                else
                                {
                                    b_DisableSelectChange = true;
                                    richTextBox1.Select(SelRange.iLeft, 1);
                                    SetSelectionDefaultColor();

                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = SelRange.iLeft + 1;
                                    SelRange.iLeft += 1;
                                    if (richTextBox1.SelectionStart == i_MouseDownPos)
                                    {
                                        SelRange.SetEmpty();
                                    }
                                }
                            }
                            b_DisableSelectChange = false;
                            this.IfNeedAddaTag();
                            e.Handled = true;
                            break;
                        }
                        else if (!SelRange.Empty())
                        {
                            richTextBox1.SelectionStart = SelRange.iRight + 1;
                            DisSelect();
                            this.IfNeedAddaTag();
                            e.Handled = true;
                            break;
                        }
                        else if (richTextBox1.SelectionLength == 0 && iBeam == BoxRealLen)
                        {
                            e.Handled = true;
                            break;
                        }
                        else if (richTextBox1.SelectionLength == 0 && IsRightCharIntegerFont() == true)
                        {
                            iBeam += 1;
                            while (iBeam <= BoxRealLen && strOld[iBeam - 1] != ',')
                            {
                                iBeam += 1;
                            }
                            richTextBox1.SelectionStart = iBeam;
                            e.Handled = true;
                            break;
                        }
                        else
                        {
                            break;
                        }
                    }
                case Keys.Up:
                    {
                        // Shift+Up only records the anchor and a flag; the control moves the
                        // native selection and SelectionChanged turns it into a highlight.
                        if (e.Shift)
                        {
                            b_IsUpDownArrow_Shift = true;
                            if (SelRange.Empty())
                            {
                                i_MouseDownPos = iBeam;
                            }

                            if (b_IsShowCheckedListBox)
                            {
                                HideCheckedListBox();
                            }

                            break;

                        }
                        else if (b_IsShowCheckedListBox)
                        {
                            checkedListBox1.Focus();

                            if (checkedListBox1.SelectedIndex == -1)
                            {
                                checkedListBox1.SelectedIndex = checkedListBox1.Items.Count - 1;
                            }
                            else
                            {
                                checkedListBox1.SelectedIndex -= 1;
                            }
                            e.Handled = true;
                            break;
                        }
                        if (!SelRange.Empty())
                        {
                            richTextBox1.SelectionLength = 0;
                            richTextBox1.SelectionStart = SelRange.iLeft;
                            DisSelect();
                            this.IfNeedAddaTag();
                        }
                        // Up on the first line is refused; otherwise SelectionChanged is told to
                        // pull the caret out of any tag it lands in.
                        if (this.IsIBeamAtFirstLine())
                        {
                            e.Handled = true;
                            break;
                        }
                        this.b_IsUpArrowPress = true;

                        break;
                    }
                case Keys.Down:
                    {
                        if (e.Shift)
                        {
                            b_IsUpDownArrow_Shift = true;
                            if (SelRange.Empty())
                            {
                                i_MouseDownPos = iBeam;
                            }

                            if (b_IsShowCheckedListBox)
                            {
                                HideCheckedListBox();
                            }

                            break;

                        }
                        else if (b_IsShowCheckedListBox)
                        {
                            checkedListBox1.Focus();

                            // Down from the last item goes back to -1 (no item highlighted).
                            if (checkedListBox1.SelectedIndex == checkedListBox1.Items.Count - 1)
                            {
                                checkedListBox1.SelectedIndex = -1;
                            }
                            else
                            {
                                checkedListBox1.SelectedIndex += 1;
                            }
                            e.Handled = true;
                            break;
                        }
                        if (!SelRange.Empty())
                        {
                            richTextBox1.SelectionLength = 0;
                            richTextBox1.SelectionStart = SelRange.iRight + 1;
                            DisSelect();
                            this.IfNeedAddaTag();
                        }
                        if (this.IsIBeamAtLastLine())
                        {
                            e.Handled = true;
                            break;
                        }

                        this.b_IsDownArrowPress = true;

                        break;
                    }
                case Keys.Back:
                    {
                        // Backspace deletes a highlight as a whole. After a stray comma (at the
                        // start, after another comma or after a line break) the default delete
                        // runs; after an edit entry's comma the caret just steps left over it;
                        // after a tag's comma the whole tag is removed.
                        if (!SelRange.Empty())
                        {
                            DelSelection(); // character selected
                            LastNeedUndos = NeedUndoTimes.DEFAULT;
                            e.Handled = true;
                            break;
                        }
                        LastNeedUndos = NeedUndoTimes.DEFAULT;
                        if (iBeam == 0)
                        {
                            this.SetInputPosEditFont();
                            break;
                        }
                        else if (iBeam > 0 && strOld[iBeam - 1] == ',')
                        {
                            if (iBeam == 1 || strOld[iBeam - 2] == ',' || strOld[iBeam - 2] == '\r' || strOld[iBeam - 2] == '\n')
                            {
                                break;
                            }
                            else if (this.IsLeftCharIntegerFont() == false)
                            {
                                richTextBox1.SelectionStart -= 1;
                                e.Handled = true;
                                break;
                            }
                        }
                        if (strOld[iBeam - 1] == ',' && IsLeftCharIntegerFont() == true)
                        {
                            StrRange strL = this.GetStrBeforeIBeam();
                            this.RemoveText(strL.iLeft, strL.Length());
                            e.Handled = true;
                            break;
                        }
                        this.SetInputPosEditFont();
                        break; // case Keys.Back:
                    }
                case Keys.ShiftKey:
                    {
                        // Shift down records the anchor for a later Shift+click: the caret when
                        // nothing is highlighted, otherwise the current anchor.
                        b_IsShiftKeyDown = true;
                        if (SelRange.Empty())
                        {
                            i_LastSelStartAtShift = richTextBox1.SelectionStart;
                        }
                        else
                        {
                            i_LastSelStartAtShift = i_MouseDownPos;
                        }
                        break;
                    }
                case Keys.ControlKey:
                    {
                        b_IsCtrlKeyDown = true;
                        break;
                    }
                case Keys.Escape:
                    {
                        DisSelect();
                        e.Handled = true;
                        this.IfNeedAddaTag();
                        this.HideCheckedListBox();
                        this.SetInputPosEditFont();
                        break;
                    }
                // Return moves focus to the OK button instead of inserting a line break; it does
                // not press the button.
                case Keys.Return:
                    {
                        if (b_IsShowCheckedListBox)
                        {
                            HideCheckedListBox();
                        }
                        BTN_OK.Focus();
                        e.Handled = true;
                        break;
                    }
                case Keys.F1:
                    {
                        if (b_IsShowCheckedListBox)
                        {
                            HideCheckedListBox();
                        }
                        this.ShowHelper();
                        e.Handled = true;
                        break;
                    }
                default:
                    {
                        break;
                    }

            }
        }

        #region ----------- richTextBox1_KeyUp ------------
        /// <summary>
        /// Clears the key-state flags set in KeyDown when the keys are released.
        /// </summary>
        private void richTextBox1_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.ShiftKey:
                    {
                        b_IsUpDownArrow_Shift = false;
                        b_IsShiftKeyDown = false;
                        break;
                    }
                case Keys.ControlKey:
                    {
                        b_IsCtrlKeyDown = false;
                        break;
                    }
                case Keys.Up:
                    {
                        b_IsUpDownArrow_Shift = false;
                        break;
                    }
                case Keys.Down:
                    {
                        b_IsUpDownArrow_Shift = false;
                        break;
                    }
                default:
                    {
                        break;
                    }
            }
        }

        #endregion

        #endregion
        #region -- Word before the IBeam --
        /// <summary>
        /// Finds the word ending at the caret, starting after the previous space or comma. For
        /// example, "ab,cd ef" with the caret at 8 gives "ef" at 6..7; a caret at 0 gives an empty
        /// range with strTag null.
        /// </summary>
        private StrRange GetWordBeforeIBeam()
        {
            StrRange strRange = new StrRange();
            int CurIBeamPos = richTextBox1.SelectionStart;
            if (CurIBeamPos > 0)
            {
                strRange.iRight = CurIBeamPos - 1;
                int i = CurIBeamPos - 1;
                for (; i >= 0; i--)
                {
                    if (richTextBox1.Text[i] == ' ' || richTextBox1.Text[i] == ',')
                    {
                        break;
                    }
                }
                if (i < 0)
                {
                    strRange.iLeft = 0;
                    if (!strRange.Empty())
                    {
                        strRange.strTag = richTextBox1.Text.Substring(strRange.iLeft, strRange.Length());
                    }
                }
                else
                {
                    strRange.iLeft = i + 1;
                    if (!strRange.Empty())
                    {
                        strRange.strTag = richTextBox1.Text.Substring(strRange.iLeft, strRange.Length());
                    }
                }
            }
            if (strRange.Empty())
            {
                strRange.SetEmpty();
            }
            return strRange;
        }
        #endregion
        /// <summary>
        /// Central selection handler, skipped during set-up, suppression or re-entry. For a
        /// collapsed caret it keeps the placeholder consistent and snaps the caret out of tags
        /// after Up or Down. For a native selection made by dragging, Shift+arrows or Shift+click
        /// it paints a highlight snapped to tag boundaries, records it in SelRange and collapses
        /// the native selection.
        /// </summary>
        private void richTextBox1_SelectionChanged(object sender, System.EventArgs e)
        {
            if (b_IsInitialTags || b_DisableSelectChange || b_IsInSelectChange == true)
            {
                return;
            }
            b_IsInSelectChange = true;

            int iBeam = richTextBox1.SelectionStart;
            int iLen = richTextBox1.SelectionLength;
            int BoxRealLen = GetBoxTextRealLength();
            string strAll = GetRichText();

            bool bIsTag = this.IsBoxTextHasAddaTag();
            if (richTextBox1.SelectionLength == 0)
            {
                this.SetInputPosEditFont();
                this.SetSelectionDefaultColor();
                if (bIsTag == true)
                {
                    // Same placeholder rules as IfNeedAddaTag, applied here for caret moves the
                    // form did not make itself.
                    if (richTextBox1.SelectionStart < BoxRealLen && SelRange.iRight < BoxRealLen - 1)
                    {
                        this.RemoveText(BoxRealLen, strAddaTag.Length);
                    }
                    else if (richTextBox1.SelectionStart > BoxRealLen)
                    {
                        richTextBox1.SelectionStart = BoxRealLen;
                        iBeam = richTextBox1.SelectionStart;
                    }
                }
                else if (richTextBox1.SelectionStart == BoxRealLen)
                {
                    this.SetInputPosEditFont();

                    if (BoxRealLen > 0 && strAll[BoxRealLen - 1] != ',' && strAll[BoxRealLen - 1] != '\r')
                    {
                        richTextBox1.SelectedText += ",";
                        BoxRealLen = BoxRealLen + 1;
                        richTextBox1.SelectionStart = BoxRealLen;
                    }
                    this.InsertIntegerFontStr(strAddaTag);

                    richTextBox1.SelectionLength = 0;
                    richTextBox1.SelectionStart = BoxRealLen;
                    this.SetInputPosEditFont();
                }
            }
            iBeam = richTextBox1.SelectionStart;
            this.SetInputPosEditFont();
            strAll = GetRichText();
            if (b_IsUpArrowPress)
            {
                // After Up the caret is moved back to the start of a tag it landed in; after Down
                // it is moved forward to just after the tag's comma.
                if (iBeam > 0 && strAll[iBeam - 1] != ',' && IsLeftCharIntegerFont())
                {
                    while (iBeam > 0 && strAll[iBeam - 1] != ',')
                    {
                        iBeam -= 1;
                    }
                    richTextBox1.SelectionStart = iBeam;
                }
                this.SetInputPosEditFont();
                this.IfNeedAddaTag();
                b_IsUpArrowPress = false;
            }
            else if (b_IsDownArrowPress)
            {
                if (iBeam > 0 && strAll[iBeam - 1] != ',' && IsLeftCharIntegerFont())
                {
                    while (strAll[iBeam - 1] != ',')
                    {
                        iBeam += 1;
                    }
                    richTextBox1.SelectionStart = iBeam;
                }
                this.SetInputPosEditFont();
                this.IfNeedAddaTag();
                b_IsDownArrowPress = false;
            }

            if (richTextBox1.SelectionLength != 0)
            {
                if (b_IsMouseSelecting || b_IsUpDownArrow_Shift || b_IsMouseShift_Select)
                {
                    // A selection starting at or past the real end collapses to the end, and one
                    // running into the placeholder is trimmed to stop before it.
                    if (richTextBox1.SelectionStart >= BoxRealLen)
                    {
                        richTextBox1.SelectionLength = 0;
                        richTextBox1.SelectionStart = BoxRealLen;
                        iBeam = richTextBox1.SelectionStart;
                        SetInputPosEditFont();
                        b_IsInSelectChange = false;
                        return;
                    }
                    else if (richTextBox1.SelectionStart + richTextBox1.SelectionLength > BoxRealLen)
                    {
                        richTextBox1.SelectionLength = BoxRealLen - richTextBox1.SelectionStart;
                        iLen = richTextBox1.SelectionLength;
                    }
                    // On the first drag step a whole-tag highlight made by MouseDown is cleared,
                    // so the drag starts from plain text.
                    if (i_IsMouseSelecting_Begin == 1 && IsSelRangeIntegrFont())
                    {
                        richTextBox1.Select(SelRange.iLeft, SelRange.Length());
                        SetSelectionDefaultColor();
                        SelRange.SetEmpty();
                        richTextBox1.SelectionLength = iLen;
                        richTextBox1.SelectionStart = iBeam;

                        i_IsMouseSelecting_Begin = 2;
                    }
                    else
                    {
                        i_IsMouseSelecting_Begin = 2;
                    }
                    // The selection starts left of the anchor: the highlight grows or shrinks on
                    // its left side, with the new edge snapped to a tag boundary.
                    if (iBeam < i_MouseDownPos)
                    {
                        if (SelRange.iLeft == i_MouseDownPos && SelRange.iRight >= i_MouseDownPos && iBeam + iLen == SelRange.iRight + 1)
                        {
                            iLen -= SelRange.Length();
                            DisSelect();
                        }
                        SelRange.iRight = i_MouseDownPos - 1;
                        if (iBeam < SelRange.iLeft || SelRange.iLeft == -1)
                        {
                            if (SelRange.iLeft == -1)
                            {
                                SelRange.iLeft = i_MouseDownPos;
                            }

                            int validPos;
                            if (b_IsUpDownArrow_Shift)
                            {
                                validPos = this.GetCursorValidLeft();
                            }
                            else
                            {
                                validPos = this.GetCursorValidRight();
                            }
                            // Paints from the snapped position up to the old left edge; reaching
                            // the anchor again means nothing is selected.
                            this.SetSelRangeColor(validPos, SelRange.iLeft - validPos);
                            if (validPos == i_MouseDownPos)
                            {
                                SelRange.iLeft = -1;
                            }
                            else
                            {
                                SelRange.iLeft = validPos;
                            }
                            richTextBox1.SelectionLength = 0;
                            richTextBox1.SelectionStart = validPos;
                        }

                        else
                        {
                            // The left edge is unchanged, so the right end of the native selection
                            // tells whether the highlight shrank towards the anchor or crossed it.
                            if (iBeam == SelRange.iLeft)
                            {
                                if (iBeam + iLen == i_MouseDownPos)
                                {
                                    DisSelect();
                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = i_MouseDownPos;
                                }
                                if (iBeam + iLen < i_MouseDownPos)
                                {
                                    int validpos;
                                    if (b_IsUpDownArrow_Shift)
                                    {
                                        validpos = this.GetCursorValidRight(iBeam + iLen);
                                    }
                                    else
                                    {
                                        validpos = this.GetCursorValidLeft(iBeam + iLen);
                                    }
                                    if (validpos > SelRange.iLeft)
                                    {
                                        richTextBox1.Select(SelRange.iLeft, validpos - SelRange.iLeft);
                                        this.SetSelectionDefaultColor();
                                    }
                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = validpos;
                                    SelRange.iLeft = validpos;
                                }
                                if (iBeam + iLen > i_MouseDownPos)
                                {
                                    DisSelect();
                                    SelRange.SetEmpty();
                                    SelRange.iLeft = i_MouseDownPos;
                                    int validpos = GetCursorValidLeft(iBeam + iLen);
                                    SetSelRangeColor(i_MouseDownPos, validpos - i_MouseDownPos);
                                    richTextBox1.SelectionLength = 0;
                                    richTextBox1.SelectionStart = validpos;
                                    SelRange.iRight = validpos - 1;
                                }
                            }
                        }
                    }
                    else if (iBeam == i_MouseDownPos && iLen > 0)
                    {
                        if (SelRange.Empty())
                        {
                            int validPos;
                            if (b_IsUpDownArrow_Shift)
                            {
                                validPos = this.GetCursorValidRight(iBeam + iLen);
                            }
                            else
                            {
                                validPos = this.GetCursorValidLeft(iBeam + iLen);
                            }
                            if (validPos > i_MouseDownPos)
                            {
                                this.SetSelRangeColor(i_MouseDownPos, validPos - i_MouseDownPos);
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = validPos;
                                SelRange.iLeft = i_MouseDownPos;
                                SelRange.iRight = validPos - 1;
                            }
                            else
                            {
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = i_MouseDownPos;
                            }
                        }
                        else
                        {
                            DisSelect();
                            richTextBox1.SelectionLength = 0;
                            richTextBox1.SelectionStart = i_MouseDownPos;

                        }
                    }
                    else if (iBeam > i_MouseDownPos)
                    {
                        SelRange.iLeft = i_MouseDownPos;

                        if (iBeam == SelRange.iRight + 1)
                        {
                            int validPos;
                            if (b_IsUpDownArrow_Shift)
                            {
                                validPos = this.GetCursorValidRight(iBeam + iLen);
                            }
                            else
                            {
                                validPos = this.GetCursorValidLeft(iBeam + iLen);
                            }
                            if (validPos > iBeam)
                            {
                                this.SetSelRangeColor(i_MouseDownPos, validPos - i_MouseDownPos);
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = validPos;
                                SelRange.iLeft = i_MouseDownPos;
                                SelRange.iRight = validPos - 1;
                            }
                            else
                            {
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = iBeam;
                            }
                        }
                        else if (iBeam < SelRange.iRight + 1)
                        {
                            int validPos;
                            if (b_IsUpDownArrow_Shift)
                            {
                                validPos = this.GetCursorValidLeft();
                            }
                            else
                            {
                                validPos = this.GetCursorValidRight(iBeam);
                            }
                            if (validPos < SelRange.iRight + 1)
                            {
                                richTextBox1.Select(validPos, SelRange.iRight + 1 - validPos);
                                this.SetSelectionDefaultColor();
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = validPos;
                                SelRange.iRight = validPos - 1;
                            }
                            else
                            {
                                richTextBox1.SelectionLength = 0;
                                richTextBox1.SelectionStart = SelRange.iRight + 1;
                            }
                        }
                    }
                    // Settles the placeholder for the new caret and clears the one-shot drag
                    // flags.
                    this.IfNeedAddaTag();
                    b_IsMouseSelecting = false;
                    b_IsMouseShift_Select = false;
                }
            }
            b_IsInSelectChange = false;
        }

        /// <summary>
        /// Updates the edited state, then, outside undo replay, adds a comma after an edit word
        /// that now ends before a line break, a tag or the real end, and opens suggestions for the
        /// word before the caret.
        /// </summary>
        private void richTextBox1_TextChanged(object sender, System.EventArgs e)
        {
            if (b_IsInitialTags || b_IsInTextChange)
            {
                return;
            }
            b_IsInTextChange = true;

            if (!b_DisableTestTextEdited)
            {
                this.IsRealTextChanged();
            }
            else
            {
                b_DisableTestTextEdited = false;
            }

            if (b_DisableTextChange)
            {
                b_IsInTextChange = false;
                return;
            }

            int iBeam = richTextBox1.SelectionStart;
            int iLen = richTextBox1.SelectionLength;
            string strAll = richTextBox1.Text;
            int BoxRealLen = this.GetBoxTextRealLength();
            if (iLen == 0)
            {
                if (iBeam > 0 && strAll[iBeam - 1] != ',' && strAll[iBeam - 1] != '\r' && this.IsLeftCharEditFont())
                {
                    if (this.IsRightCharENTER() || this.IsRightCharIntegerFont() || iBeam == BoxRealLen)
                    {
                        // For example, typing "x" at the end of "ab," gives "ab,x" with the caret
                        // at 4 at the real end, which becomes "ab,x," with the caret kept at 4.
                        richTextBox1.SelectedText += ",";
                        richTextBox1.SelectionStart = iBeam;
                        BoxRealLen = BoxRealLen + 1;
                    }
                }

                SetInputPosEditFont();
            }

            strAll = richTextBox1.Text;

            // Suggestions are offered only with edit text right of the caret, which is often the
            // comma just added above.
            if (!b_DisableShowCheckListBox && !b_IsCheckListFocus && iBeam < BoxRealLen && iLen == 0 && strAll[iBeam] != '\r' && !this.IsRightCharIntegerFont())
            {
                StrRange strRange = this.GetWordBeforeIBeam();
                SetInputPosEditFont();
                if (strRange.Empty() || strRange.strTag == null || strRange.strTag == "")
                {
                    this.HideCheckedListBox();
                    b_IsInTextChange = false;
                    return;
                }
                StringCollection strCollection = this.GetSimilarStrFromCUIFile(strRange.strTag);
                if (strCollection.Count == 0)
                {

                    HideCheckedListBox();
                    b_IsInTextChange = false;
                    return;
                }
                StrRange strRight = this.GetStrAfterIBeam();

                // Remembered so the list handlers can put this text back when a choice is undone.
                this.strR_OnEdit = strRight;

                ArrayList strArray = new ArrayList();
                ArrayList strFilterCMDArray = FindAllIntegerTagsInBox();
                int ArrayLen = strCollection.Count;
                int filterArrayLen = strFilterCMDArray.Count;
                // Suggestions already in the box carry their range and show checked; the others
                // get an empty range and show unchecked. Matching against the box is exact and
                // case-sensitive.
                for (int i = 0; i < ArrayLen; i++)
                {
                    bool isinFilter = false;
                    for (int j = 0; j < filterArrayLen; j++)
                    {
                        StrRange strRRR = (StrRange)strFilterCMDArray[j];
                        if (strCollection[i] == strRRR.strTag)
                        {
                            strArray.Add(strRRR);
                            isinFilter = true;
                            break;
                        }
                    }
                    if (!isinFilter)
                    {
                        StrRange strR = new StrRange();
                        strR.SetEmpty();
                        strR.strTag = strCollection[i];
                        strArray.Add(strR);
                    }
                }
                Point pt = GetPosForCheckListBox();

                ShowCheckedListBox(strArray, pt);

            }

            b_IsInTextChange = false;
        }

        /// <summary>
        /// Compares only the real length with the last one seen, so an edit that leaves the length
        /// unchanged counts as not edited.
        /// </summary>
        private void IsRealTextChanged()
        {
            int BoxRealTextLength = GetBoxTextRealLength();
            if (BoxRealTextLength != LastLength)
            {
                this.b_IsTextEdited = true;
                LastLength = BoxRealTextLength;
            }
            else
            {
                this.b_IsTextEdited = false;
            }
        }
        /// <summary>
        /// Converts the caret position to screen coordinates 20 pixels below it, where the flyout
        /// is placed.
        /// </summary>
        private Point GetPosForCheckListBox()
        {
            Point pt = richTextBox1.GetPositionFromCharIndex(richTextBox1.SelectionStart);

            Point curPt = new Point();
            curPt.X = pt.X + richTextBox1.Location.X;
            curPt.Y = pt.Y + richTextBox1.Location.Y + 20;//Rect Height of Pixel 20
            return this.PointToScreen(curPt);
        }
        /// <summary>
        /// Same test TextChanged uses before adding a comma; UndoOperation uses it to tell when an
        /// undo step has reached a state where a comma was added automatically.
        /// </summary>
        private bool IsNeedCommas()
        {
            int iBeam = richTextBox1.SelectionStart;
            int iLen = richTextBox1.SelectionLength;
            int BoxRealLen = GetBoxTextRealLength();
            string strAll = GetRichText();
            if (iLen == 0 && iBeam > 0 && strAll[iBeam - 1] != ',' && strAll[iBeam - 1] != '\r' && IsLeftCharEditFont())
            {
                if (IsRightCharENTER() || IsRightCharIntegerFont() || iBeam == BoxRealLen)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// True when any space-separated word of str1 starts with str2; "line type" with "ty" is
        /// true, with "ine" false. The test is case-sensitive, so the caller passes lowercased
        /// text.
        /// </summary>
        private bool IsStrContain(string str1, string str2)//str1 for primary, str2 for attached
        {
            char[] delimiter = { ' ' };
            string[] strArray = str1.Split(delimiter, StringSplitOptions.RemoveEmptyEntries);
            int ArrayLen = strArray.Length;
            for (int i = 0; i < ArrayLen; ++i)
            {
                if (strArray[i].StartsWith(str2))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Collects the distinct tags having a word that starts with the given text, ignoring case,
        /// and returns them sorted with ArrayList.Sort's default comparer, in their original
        /// casing.
        /// </summary>
        private StringCollection GetSimilarStrFromCUIFile(string str)
        {
            StringCollection arrayStr = new StringCollection();
            string s = str.ToLower();
            int ArrayLen = AllDefinedTags.Count;
            for (int i = 0; i < ArrayLen; i++)
            {
                string sTemp = AllDefinedTags[i];
                string sTempL = sTemp.ToLower();
                if (IsStrContain(sTempL, s) && !arrayStr.Contains(AllDefinedTags[i]))
                {
                    arrayStr.Add(AllDefinedTags[i]);
                }
            }


            ArrayList orArray = new ArrayList();
            ArrayLen = arrayStr.Count;
            int j = 0;
            for (; j < ArrayLen; j++)
            {
                orArray.Add(arrayStr[j]);
            }
            orArray.Sort();
            arrayStr.Clear();
            j = 0;
            for (; j < ArrayLen; j++)
            {
                arrayStr.Add((string)(orArray[j]));
            }
            return arrayStr;
        }
        #region -- Shown --
        private void TagsEditorForm_Shown(object sender, System.EventArgs e)
        {
            this.richTextBox1.Focus();
        }
        #endregion
        /// <summary>
        /// Disposes the two fonts the constructor created, after the base class has released its
        /// controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            if (disposing)
            {
                if (EditFont != null) EditFont.Dispose();
                if (IntegerFont != null) IntegerFont.Dispose();
            }
        }
        private string GetRichText()
        {
            return this.richTextBox1.Text;
        }
        #endregion

        private void TagsEditorForm_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (b_IsShowCheckedListBox)
            {
                HideCheckedListBox();
            }
        }
        /// <summary>
        /// Keeps the open flyout at the offset recorded in Pt_Distance while the dialog moves.
        /// </summary>
        private void TagsEditorForm_Move(object sender, System.EventArgs e)
        {
            if (b_IsShowCheckedListBox)
            {
                Point pt = new Point(Pt_Distance.X, Pt_Distance.Y);
                pt.Offset(this.Location);
                FlyOut.Location = pt;
            }
        }
        private void TagsEditorForm_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.F1:
                    {
                        if (b_IsShowCheckedListBox)
                        {
                            HideCheckedListBox();
                        }
                        this.ShowHelper();
                        e.Handled = true;
                        break;
                    }
                default:
                    {
                        break;
                    }
            }
        }
        #region -- Help --
        /// <summary>
        /// Opens the "TagEditorDialog" help topic, only when the host's current
        /// HostApplicationServices instance exists.
        /// </summary>
        private void ShowHelper()
        {
            if (Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current != null)
            {
                Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "TagEditorDialog");
            }
        }
        #endregion
        #region EventHandlers
        /// <summary>
        /// Order and case both matter: a reordered or recased list counts as changed.
        /// </summary>
        private bool ResultChanged(StringCollection result)
        {
            int oldCount = DefinedTags.Count;
            int newCount = result.Count;
            if (newCount == oldCount)
            {
                for (int i = 0; i < newCount; i++)
                {
                    if (!DefinedTags[i].Equals(result[i]))
                    {
                        return true;
                    }
                }
                return false;
            }
            return true;
        }
        /// <summary>
        /// An unchanged result closes the dialog with Cancel, leaving _CurrentTags as it was passed
        /// in. A changed one is copied into a new collection, DialogResult becomes OK, and
        /// PropertyControl.MarkDirtyAndUpdate is called before closing.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            StringCollection strResult = GetResult();

            if (!ResultChanged(strResult))
            {
                this.DialogResult = DialogResult.Cancel;
                this.Close();
                return;
            }

            _CurrentTags = new StringCollection();
            int Len = strResult.Count;
            for (int i = 0; i < Len; i++)
            {
                _CurrentTags.Add(strResult[i]);
            }


            this.DialogResult = DialogResult.OK;
            PropertyControl.MarkDirtyAndUpdate();
            this.Close();
        }
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
        /// <summary>
        /// Hides the flyout so it does not stay on screen after the dialog closes.
        /// </summary>
        private void TagsEditorForm_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            if (b_IsShowCheckedListBox)
            {
                HideCheckedListBox();
            }
        }
        #endregion
    }
}
