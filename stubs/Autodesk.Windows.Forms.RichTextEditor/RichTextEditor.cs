// Stand-in for the CAD program's rich text editor control (Autodesk.Windows.Forms.RichTextEditor):
// a RichTextBox with a small font toolbar. Text can be given whole (MText) or as a list of tokens whose
// read-only ones (fields) are protected from editing; the edited text is split back into the tokens.
// Mono's RichTextBox does not enforce SelectionProtected, so an edit that changes a field is undone here.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Windows.Forms.RichTextEditor
{
    /// <summary>
    /// One piece of the edited text, made editable or not (the add-on passes true for its literal text
    /// and false for its fields); a read-only piece cannot be changed in the editor.
    /// </summary>
    public class StringToken
    {
        public StringToken(string value, bool editable)
        {
            Value = value;
            ReadOnly = !editable;
        }

        public string Value { get; set; }
        public bool ReadOnly { get; set; }
    }

    public class RichTextEditor : UserControl
    {
        private readonly RichTextBox textBox = new RichTextBox();
        private readonly ToolStrip toolBar = new ToolStrip();
        private List<StringToken> tokens;
        private string lockedText = "";
        private Font font;
        private double fontScale = 1.0;

        public RichTextEditor()
        {
            textBox.Dock = DockStyle.Fill;
            textBox.TextChanged += (s, e) => KeepFields();
            toolBar.Dock = DockStyle.Top;
            toolBar.Items.Add(new ToolStripButton("B", null, (s, e) => ToggleStyle(FontStyle.Bold)));
            toolBar.Items.Add(new ToolStripButton("I", null, (s, e) => ToggleStyle(FontStyle.Italic)));
            toolBar.Items.Add(new ToolStripButton("U", null, (s, e) => ToggleStyle(FontStyle.Underline)));
            Controls.Add(textBox);
            Controls.Add(toolBar);
        }

        /// <summary>Puts back the text as it last held every read-only token, in order, unchanged.</summary>
        private void KeepFields()
        {
            int position = 0;
            for (int i = 0; tokens != null && i < tokens.Count && position >= 0; i++)
                if (tokens[i].ReadOnly && (position = textBox.Text.IndexOf(tokens[i].Value, position, StringComparison.Ordinal)) >= 0)
                    position += tokens[i].Value.Length;
            if (position >= 0)
                lockedText = textBox.Text;
            else
            {
                int caret = Math.Min(textBox.SelectionStart, lockedText.Length);
                textBox.Text = lockedText;
                textBox.Select(caret, 0);
            }
        }

        private void ToggleStyle(FontStyle style)
        {
            Font current = textBox.SelectionFont ?? textBox.Font;
            textBox.SelectionFont = new Font(current, current.Style ^ style);
        }

        /// <summary>The whole text; setting it drops any token list.</summary>
        public string MText
        {
            get { return textBox.Text; }
            set
            {
                tokens = null;
                textBox.SelectAll();
                textBox.SelectionProtected = false;
                textBox.Text = value ?? "";
            }
        }

        /// <summary>
        /// Setting shows the tokens one after the other, the read-only ones protected. Reading gives
        /// the tokens in the same order: read-only ones as they were, and the text a user typed
        /// between two read-only ones to the first editable token there (the others empty).
        /// </summary>
        public IList<StringToken> MTextTokens
        {
            get
            {
                if (tokens == null)
                    return new List<StringToken> { new StringToken(textBox.Text, true) };
                string text = textBox.Text;
                List<StringToken> result = new List<StringToken>();
                int position = 0;
                for (int i = 0; i < tokens.Count; i++)
                {
                    if (tokens[i].ReadOnly)
                    {
                        position = text.IndexOf(tokens[i].Value, position, StringComparison.Ordinal) + tokens[i].Value.Length;
                        result.Add(new StringToken(tokens[i].Value, false));
                        continue;
                    }
                    int next = i + 1;
                    while (next < tokens.Count && !tokens[next].ReadOnly)
                        next++;
                    int end = next < tokens.Count ? text.IndexOf(tokens[next].Value, position, StringComparison.Ordinal) : text.Length;
                    result.Add(new StringToken(text.Substring(position, end - position), true));
                    for (i++; i < next; i++)
                        result.Add(new StringToken("", true));
                    i--;
                    position = end;
                }
                return result;
            }
            set
            {
                MText = "";
                tokens = new List<StringToken>();
                foreach (StringToken token in value)
                {
                    tokens.Add(new StringToken(token.Value, !token.ReadOnly));
                    int start = textBox.TextLength;
                    textBox.AppendText(token.Value);
                    if (token.ReadOnly)
                    {
                        textBox.Select(start, token.Value.Length);
                        textBox.SelectionProtected = true;
                    }
                }
                textBox.Select(textBox.TextLength, 0);
            }
        }

        public Font MTextFont
        {
            get { return font ?? textBox.Font; }
            set
            {
                font = value;
                ApplyFont();
            }
        }

        /// <summary>The text is shown at the font's size times this scale.</summary>
        public double MTextFontScale
        {
            get { return fontScale; }
            set
            {
                fontScale = value;
                ApplyFont();
            }
        }

        private void ApplyFont()
        {
            if (font != null && fontScale > 0)
                textBox.Font = new Font(font.FontFamily, (float)(font.Size * fontScale), font.Style);
        }

        public Color MTextColor
        {
            get { return textBox.ForeColor; }
            set { textBox.ForeColor = value; }
        }

        public string PlainText
        {
            get { return textBox.Text; }
            set { MText = value; }
        }

        public string RTFText
        {
            get { return textBox.Rtf; }
            set
            {
                tokens = null;
                textBox.Rtf = value;
            }
        }

        public bool ToolbarEnabled
        {
            get { return toolBar.Enabled; }
            set { toolBar.Enabled = value; }
        }

        public bool ToolBarVisible
        {
            get { return toolBar.Visible; }
            set { toolBar.Visible = value; }
        }
    }
}
