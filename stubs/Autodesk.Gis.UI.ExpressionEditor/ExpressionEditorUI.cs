// Stand-in for the map add-on's expression editor (Autodesk.Gis.UI.ExpressionEditor): the editor window a
// style editor opens on a value (a text box with OK and Cancel; OK takes an expression that parses with the
// feature data library's expression parser, or a literal of the kind the context expects), the kinds of
// result a context expects, its option sets and the feature classes an expression may name.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Autodesk.Gis.UI.ExpressionEditor
{
    public enum ExpectedResultType
    {
        Any,
        BOOL,
        DATETIME,
        NUMBER,
        STRING,
        TEXT,
        Numeric,
        String,
        Text,
        Integer101Dec,
        StringExpression
    }

    public enum OptionsInterfaceType
    {
        eOptions_Expression,
        eOptions_Math
    }

    /// <summary>A feature class's properties as the editor lists them: name, and whether it holds text.</summary>
    public class ExtendedFdoClass
    {
        public Dictionary<string, bool> ExtendedClassProperties { get; } = new Dictionary<string, bool>();
    }

    public class ExpressionEditorUI : Form
    {
        private readonly TextBox _text = new TextBox();
        private readonly Label _message = new Label();

        public ExpressionEditorUI(EvaluatorContextBase context, string expression)
        {
            EvaluatorContext = context;
            Text = "Expression";
            ClientSize = new Size(420, 180);
            _text.Multiline = true;
            _text.Text = expression ?? "";
            _text.SetBounds(8, 8, 404, 110);
            _message.SetBounds(8, 122, 404, 20);
            var ok = new Button { Text = "OK" };
            ok.SetBounds(256, 148, 75, 24);
            ok.Click += (s, e) => Accept();
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            cancel.SetBounds(337, 148, 75, 24);
            Controls.AddRange(new Control[] { _text, _message, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
            Shown += (s, e) => _message.Text = "Expected: " + EvaluatorContext.ExpectedResultType;
        }

        public EvaluatorContextBase EvaluatorContext { get; private set; }

        /// <summary>The expression as edited (as given until OK).</summary>
        public string ExpressionValue
        {
            get { return _text.Text; }
        }

        private void Accept()
        {
            string problem = Check(_text.Text, EvaluatorContext == null ? ExpectedResultType.Any : EvaluatorContext.ExpectedResultType);
            if (problem != null)
            {
                _message.Text = problem;
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>Null when the text is empty or parses as an expression whose literal (if it is one) fits the kind expected.</summary>
        private static string Check(string text, ExpectedResultType expected)
        {
            if (text.Trim().Length == 0)
                return null;
            OSGeo.FDO.Expression.Expression parsed;
            try
            {
                parsed = OSGeo.FDO.Expression.Expression.Parse(text);
            }
            catch (Exception e)
            {
                return e.Message;
            }
            bool numberExpected = expected == ExpectedResultType.NUMBER || expected == ExpectedResultType.Numeric || expected == ExpectedResultType.Integer101Dec;
            if (numberExpected && parsed is OSGeo.FDO.Expression.StringValue)
                return "A number is expected.";
            if (expected == ExpectedResultType.BOOL && parsed is OSGeo.FDO.Expression.StringValue)
                return "True or false is expected.";
            return null;
        }
    }
}
