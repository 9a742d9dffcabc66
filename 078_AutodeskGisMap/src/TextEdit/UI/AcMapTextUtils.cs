/*
 * Defines edit actions that rewrite a map label's multiline text, and each one runs through
 * Execute on an MText. Execute turns \n into \P, lets the subclass's coreExecute do its work and,
 * only on success, calls Utils.UpdateMTextWithBoldOffSpecifier. Formatting actions derive from
 * ContentUpdateAction, which splits contents shaped as {format;text} at ';', hands the format and
 * text parts to updateFormattedContent, and rejoins them. The move, edit and layer actions work on
 * the entity itself through the active document, and only move and edit report
 * InteractsWithQuadatorEditor as true. ChangeContext carries the value each action applies.
 */
namespace Autodesk.Gis.Map.TextEdit.UI
{
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.EditorInput;
    using Autodesk.AutoCAD.Geometry;
    using Autodesk.Gis.Map.Platform.Internal;
    using Autodesk.Gis.Map.Shared.WPFControls;
    using OSGeo.MapGuide;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;
    using Autodesk.Gis.Map.Platform;
    using Autodesk.AutoCAD.Colors;
    using System.Text.RegularExpressions;
    using Autodesk.Gis.Map.Platform.Utils;

    /// <summary>
    /// Input for one action. Value is boxed differently per action: a bool for the bold, italic,
    /// underline and overline toggles, an int for ColorAction, and any object whose ToString
    /// becomes the prompt for MoveAction. FontName is read by FontAction and Layer by LayerAction.
    /// </summary>
    internal struct ChangeContext
    {
        public AcMapLabelInfo LabelInfo { get; set; }
        public object Value { get; set; }
        public object FontName { get; set; }
        public Color Color { get; set; }
        public string Layer { get; set; }
    }

    internal abstract class BaseChangeAction : IChangeAction
    {
        /// <summary>
        /// Markers in the format part, before the first ';'. BoldAction and ItalicAction swap the
        /// on and off forms instead of deleting them.
        /// </summary>
        internal static readonly string BoldOn = @"|b1";
        internal static readonly string BoldOff = @"|b0";
        internal static readonly string ItalicOn = @"|i1";
        internal static readonly string ItalicOff = @"|i0";
        /// <summary>
        /// Underline, overline and colour codes are written into the text part, and a colour code
        /// ends with ContentSeparator. FontFormat is matched at the start of the format part.
        /// </summary>
        internal static readonly string UnderlineFormat = @"\L";
        internal static readonly string OverlineFormat = @"\O";
        internal static readonly string FontFormat = @"\f";
        internal static readonly string ContentSeparator = @";";
        internal static readonly string FormatStart = "{";
        internal static readonly string FormatEnd = "}";
        internal static readonly string ColorFormat = @"\c";
        internal static readonly string Paragraph = @"\P";
        internal static readonly string NewLine = @"\n";
        /// <summary>
        /// Optional colour codes, then runs of \L, then runs of \O, then text starting at a word
        /// character. Because the groups capture, Regex.Split returns the codes as separate pieces
        /// ahead of the plain text.
        /// </summary>
        internal static Regex TokenEx = new Regex(@"(\\c[0-9]*;)*(\\L+)*(\\O+)*(\w.*)", RegexOptions.IgnoreCase | RegexOptions.Compiled | RegexOptions.IgnorePatternWhitespace | RegexOptions.CultureInvariant);

        protected ChangeContext _changeContext;
        protected bool _interactsWithQuadatorEditor;

        protected BaseChangeAction(ChangeContext changeContext, bool interactsWithQuadatorEditor = false)
        {
            _changeContext = changeContext;
            _interactsWithQuadatorEditor = interactsWithQuadatorEditor;
        }

        /// <summary>
        /// Executes the action on the Multiline Text object.
        /// </summary>
        /// <param name="mt"></param>
        /// <returns></returns>
        public bool Execute(MText mt, Dictionary<Entity, AcMapLabelInfo> createdEntities)
        {
            // Normalising first means the split and case logic see only paragraph codes, e.g. A\nB
            // becomes A\PB. This replacement stays even if coreExecute fails.
            mt.Contents = mt.Contents.Replace(NewLine, Paragraph);
            bool bRet = coreExecute(mt,createdEntities);
            // The helper runs only when coreExecute succeeds, so a cancelled move does not reach
            // it.
            if (bRet)
                Utils.UpdateMTextWithBoldOffSpecifier(mt);
            return bRet;
        }

        /// <summary>
        /// The base step always succeeds. Overrides call it first and stop on false.
        /// </summary>
        protected virtual bool coreExecute(MText mt, Dictionary<Entity, AcMapLabelInfo> createdEntities)
        {
            return true;
        }

        /// <summary>
        /// True for MoveAction and EditAction, which pass true to the base constructor. All other
        /// actions keep the default false.
        /// </summary>
        public bool InteractsWithQuadatorEditor
        {
            get { return _interactsWithQuadatorEditor; }
        }
    }

    /// <summary>
    /// Action to Update Content 
    /// No changes to MText within Editor
    /// </summary>
    internal class ContentUpdateAction : BaseChangeAction
    {
        /// <summary>
        /// The code this action adds to or removes from the format part. It is empty for the case
        /// actions, which override updateFormattedContent.
        /// </summary>
        protected string _formatString = String.Empty;

        public ContentUpdateAction(ChangeContext changeContext, string formatString = "") : base(changeContext)
        {
            _formatString = formatString;
        }

        protected override bool coreExecute(MText mt, Dictionary<Entity, AcMapLabelInfo> createdEntities)
        {
            bool bRet = base.coreExecute(mt, createdEntities);

            if (!bRet)
                return bRet;

            var sb = new StringBuilder();
            string content = String.Empty;

            if (mt.Contents.StartsWith(FormatStart))
            {
                // Strips the outer braces, assuming the contents end with '}'. For
                // {\fArial|b1;\c1;Hi} the pieces are \fArial|b1, \c1 and Hi: the first becomes
                // format and the rest make up text.
                content = mt.Contents.Substring(1, mt.Contents.Length - 2);
                string[] sep = new[] { ContentSeparator };
                var tokens = content.Split(sep, StringSplitOptions.RemoveEmptyEntries);
                int count = tokens.Count();
                // With fewer than two pieces there is no text part, so sb stays empty and the
                // contents are left as they were.
                if (count >= 2)
                {
                    var format = new StringBuilder(tokens[0]);
                    var text = new StringBuilder();
                    for (int i = 1; i < count; i++)
                    {
                        // Splitting removed the ';' that ends a colour code and those inside the
                        // text, so each is put back before the following piece. In the example
                        // above, text becomes "\c1;Hi".
                        if (i > 1 || (content.Contains(ColorFormat) && !tokens[i].Contains(ColorFormat)))
                            text.Append(ContentSeparator);
                        text.Append(tokens[i]);
                    }

                    // Subclasses edit both builders in place. They are rejoined with one ';', so
                    // {\fArial|b1;\c1;Hi} comes back unchanged when nothing is edited.
                    updateFormattedContent(mt, ref format, ref text);
                    sb.Append(FormatStart);
                    sb.Append(format + ContentSeparator + text);
                    sb.Append(FormatEnd);
                }
            }
            // Empty only when the contents were not rebuilt, including contents that do not start
            // with '{'.
            if( !String.IsNullOrWhiteSpace(sb.ToString()) )
                mt.Contents = sb.ToString();
            return true;
        }

        protected virtual void updateFormattedContent(MText mt, ref StringBuilder format, ref StringBuilder content)
        {
            // Value must be a boxed bool. Unchecked removes every occurrence of _formatString from
            // the format, and checked appends it.
            if (!(bool)_changeContext.Value)
            {
                format.Replace(_formatString, string.Empty);
                return;
            }
            format.Append(_formatString);
        }
    }

    /// <summary>
    /// Action to toggle Content which has two states
    /// </summary>
    internal class ToggleContentUpdateAction : ContentUpdateAction
    {
        /// <summary>
        /// Stands for the off state and is written in place of the on marker rather than simply
        /// dropping it.
        /// </summary>
        protected string _formatStringOff = String.Empty;

        public ToggleContentUpdateAction(ChangeContext changeContext, string formatStringOn, string formatStringOff) : base(changeContext, formatStringOn)
        {
            _formatStringOff = formatStringOff;
        }

        /// <summary>
        /// With BoldAction checked, the format \fArial|b0 becomes \fArial|b1 by replacement, and
        /// \fArial with neither marker becomes \fArial|b1 by appending. Unchecked works the same
        /// way in reverse.
        /// </summary>
        protected override void updateFormattedContent(MText mt, ref StringBuilder format, ref StringBuilder content)
        {
            string formatString = format.ToString();
            bool isChecked = (bool)_changeContext.Value;
            if (isChecked)
            {
                if (formatString.Contains(_formatStringOff))
                {
                    format.Replace(_formatStringOff, _formatString);
                    return;
                }
                format.Append(_formatString);
            }
            else
            {
                if (formatString.Contains(_formatString))
                {
                    format.Replace(_formatString, _formatStringOff);
                    return;
                }
                format.Append(_formatStringOff);
            }
        }
    }

    /// <summary>
    /// Bold Action
    /// </summary>
    internal class BoldAction : ToggleContentUpdateAction
    {
        public BoldAction(ChangeContext changeContext) : base(changeContext, BoldOn, BoldOff)
        {
        }
    }

    /// <summary>
    /// Italic Action
    /// </summary>
    internal class ItalicAction : ToggleContentUpdateAction
    {
        public ItalicAction(ChangeContext changeContext) : base(changeContext, ItalicOn, ItalicOff)
        {
        }
    }

    internal abstract class OverlineUnderlineAction : ContentUpdateAction
    {
        public OverlineUnderlineAction(ChangeContext changeContext, string formatString)
            : base(changeContext, formatString)
        {
        }

        /// <summary>
        /// Presence is tested on the whole contents, format included. If the code is present and
        /// Value is false, every copy is removed from the text. If it is present and true, or
        /// absent and false, nothing changes.
        /// </summary>
        protected override void updateFormattedContent(MText mt, ref StringBuilder format, ref StringBuilder content)
        {
            if (mt.Contents.Contains(_formatString))
            {
                if (!(bool)_changeContext.Value)
                {
                    content.Replace(_formatString, string.Empty);
                    return;
                }
            }
            else
            {
                if ((bool)_changeContext.Value)
                {
                    var loc = 0;
                    if (!mt.Contents.Contains(ColorFormat))
                    {
                        content.Insert(0, _formatString);
                    }
                    else
                    {
                        // With a colour code the new code goes after the last ';' of the text, so
                        // \c1;Hi becomes \c1;\LHi and the colour code stays first.
                        loc = content.ToString().LastIndexOf(ContentSeparator);
                        content.Insert(loc + 1, _formatString);
                    }

                    // Underline should occur before the Overline otherwise there is no visual difference as formatting ends at second slash. e.g. \O\UABCD will only Underline and not both
                    var overLineUnderLineFormatOld = OverlineFormat + UnderlineFormat;
                    var overLineUnderLineFormatNew = UnderlineFormat + OverlineFormat;
                    // Adding overline to \LHi inserts at index 0 and gives \O\LHi, which this
                    // rewrites to \L\OHi.
                    if (content.ToString().Contains(overLineUnderLineFormatOld))
                    {
                        content.Replace(overLineUnderLineFormatOld, overLineUnderLineFormatNew);
                    }
                }
            }
        }
    }

    /// <summary>
    /// Action to Underline
    /// </summary>
    internal class UnderlineAction : OverlineUnderlineAction
    {
        public UnderlineAction(ChangeContext changeContext)
            : base(changeContext, UnderlineFormat)
        {
        }
    }

    /// <summary>
    /// Action to Overline
    /// </summary>
    internal class OverlineAction : OverlineUnderlineAction
    {
        public OverlineAction(ChangeContext changeContext)
            : base(changeContext, OverlineFormat)
        {
        }
    }

    /// <summary>
    /// Action to update Color
    /// </summary>
    internal class ColorAction : ContentUpdateAction
    {
        public ColorAction(ChangeContext changeContext)
            : base(changeContext, ColorFormat)
        {
        }

        /// <summary>
        /// Value must be a boxed int, and only the text part is searched. For \c1;Hi and value 5,
        /// the token \c1 becomes \c5, giving \c5;Hi. Text with no colour code gets \c5; put in
        /// front.
        /// </summary>
        protected override void updateFormattedContent(MText mt, ref StringBuilder format, ref StringBuilder content)
        {
            var formatString = content.ToString();
            if (formatString.Contains(_formatString))
            {
                var tokens = formatString.Split(new[] { ContentSeparator }, StringSplitOptions.RemoveEmptyEntries);
                foreach (var token in tokens)
                {
                    if (token.Contains(_formatString))
                    {
                        // StringBuilder.Replace changes every occurrence of that token in the
                        // text, not just the first.
                        content.Replace(token, _formatString + (int)_changeContext.Value);
                        return;
                    }
                }
                return;
            }
            content.Insert(0, _formatString + (int)_changeContext.Value + ContentSeparator);
        }
    }

    /// <summary>
    /// Action to update the Case to Upper or Lower
    /// </summary>
    internal class UpperLowerCaseAction : ContentUpdateAction
    {
        /// <summary>
        /// Picks ToUpper or the paragraph-aware lower-casing in updateFormattedContent.
        /// </summary>
        private bool _toUpper = true;

        public UpperLowerCaseAction(ChangeContext changeContext, bool toUpper = true)
            : base(changeContext)
        {
            _toUpper = toUpper;
        }

        protected override void updateFormattedContent(MText mt, ref StringBuilder format, ref StringBuilder content)
        {
            // After empty strings are dropped, \c1;\LHi splits into \c1;, \L and Hi. Only the last
            // piece, the plain text, changes case.
            var chars = TokenEx.Split(content.ToString());
            var newChars = chars.Where(s => !string.IsNullOrEmpty(s));

            var last = newChars.Last();
            // Lower case is applied per paragraph so the \P codes keep their capital P, e.g. A\PB
            // becomes a\Pb. Upper case needs no split because ToUpper leaves \P as it is.
            var convertedValue = _toUpper ? last.ToUpper() : string.Join(Paragraph, last.Split(new[] { Paragraph }, StringSplitOptions.None).Select(p => p.ToLower()));

            content.Clear();
            // Rejoins the untouched leading codes with the converted text.
            content.Append(string.Join(string.Empty, newChars.Take(newChars.Count() - 1)) + convertedValue);
        }
    }

    /// <summary>
    /// Action to update the Case to Upper
    /// </summary>
    internal class UpperCaseAction : UpperLowerCaseAction
    {
        public UpperCaseAction(ChangeContext changeContext)
            : base(changeContext)
        {
        }
    }

    /// <summary>
    /// Action to update the Case to Lower
    /// </summary>
    internal class LowerCaseAction : UpperLowerCaseAction
    {
        public LowerCaseAction(ChangeContext changeContext)
            : base(changeContext, false)
        {
        }
    }

    /// <summary>
    /// Action to update the Font
    /// </summary>
    internal class FontAction : ContentUpdateAction
    {
        public FontAction(ChangeContext changeContext)
            : base(changeContext, FontFormat)
        {
        }

        /// <summary>
        /// Acts only when the contents hold \f and the format starts with it. The part before the
        /// first '|' is the font code, so \fArial|b1 with FontName Calibri becomes \fCalibri|b1.
        /// </summary>
        protected override void updateFormattedContent(MText mt, ref StringBuilder format, ref StringBuilder content)
        {
            if (!mt.Contents.Contains(_formatString))
                return;

            var tokens = format.ToString().Split('|');
            if (tokens.Count() <= 0)
                return;

            if (!tokens[0].StartsWith(_formatString))
                return;

            format.Replace(tokens[0], _formatString + _changeContext.FontName.ToString());
        }
    }

    /// <summary>
    /// Action to Move the MTEXT
    /// Interacts with Quadator Editor
    /// </summary>
    internal class MoveAction : BaseChangeAction
    {
        public MoveAction(ChangeContext changeContext) : base(changeContext, true)
        {
        }

        /// <summary>
        /// Drags the entity picked by SelectLast, starting from the label's X/Y position at Z 0.
        /// The sampler reports NoChange while the cursor sits on that start point. On OK, mt is
        /// moved by the vector from start to pick: start (10,10) and pick (15,12) move it by (5,2).
        /// A failed selection or a cancelled drag returns false.
        /// </summary>
        protected override bool coreExecute(MText mt, Dictionary<Entity, AcMapLabelInfo> createdEntities)
        {
            bool bRet = base.coreExecute(mt, createdEntities);

            if (!bRet)
                return bRet;
            var editor = Application.DocumentManager.MdiActiveDocument.Editor;
            var db = editor.Document.Database;

            var mtLoc = new Point3d(_changeContext.LabelInfo.GetX(), _changeContext.LabelInfo.GetY(), 0);

            var selRet = editor.SelectLast();
            if (selRet.Status == PromptStatus.OK)
            {
                // Value's ToString becomes the prompt, printed on a new line.
                var dragRet = editor.Drag(selRet.Value, "\n" + _changeContext.Value.ToString(), (Point3d pt, ref Matrix3d mat) =>
                    {
                        if (mtLoc == pt)
                            return SamplerStatus.NoChange;
                        mat = Matrix3d.Displacement(mtLoc.GetVectorTo(pt));
                        return SamplerStatus.OK;
                    });
                if (dragRet.Status == PromptStatus.OK)
                {
                    var matrix = Matrix3d.Displacement(mtLoc.GetVectorTo(dragRet.Value));
                    mt.TransformBy(matrix);
                    return true;
                }
            }
            return false;
        }
    }

    /// <summary>
    /// Action to invoke In Place Editor
    /// </summary>
    internal class EditAction : BaseChangeAction
    {
        public EditAction(ChangeContext changeContext)
            : base(changeContext, true)
        {
        }

        /// <summary>
        /// Opens the in-place editor on mt with an opaque background and returns true whatever the
        /// user does there.
        /// </summary>
        protected override bool coreExecute(MText mt, Dictionary<Entity, AcMapLabelInfo> createdEntities)
        {
            bool bRet = base.coreExecute(mt, createdEntities);
            if (!bRet)
                return bRet;

            var inPlaceTextEditorSettings = new InplaceTextEditorSettings();
            inPlaceTextEditorSettings.Flags = InplaceTextEditorSettings.EditFlags.ForceOpaqueBackground;
            InplaceTextEditor.Invoke(mt, inPlaceTextEditorSettings);
            return true;
        }
    }

    /// <summary>
    /// Action to change layer
    /// </summary>
    internal class LayerAction : BaseChangeAction
    {
        public LayerAction(ChangeContext changeContext) : base(changeContext)
        {
        }

        /// <summary>
        /// The layer table is only read, so the transaction is disposed without a commit.
        /// </summary>
        protected override bool coreExecute(MText mt, Dictionary<Entity, AcMapLabelInfo> createdEntities)
        {
            bool bRet = base.coreExecute(mt, createdEntities);
            if (!bRet)
                return bRet;
            var editor = Application.DocumentManager.MdiActiveDocument.Editor;
            var db = editor.Document.Database;
            using (var t = db.TransactionManager.StartTransaction())
            {
                var layerTable = (LayerTable)t.GetObject(db.LayerTableId, OpenMode.ForRead);
                // An unknown layer name leaves mt on its current layer, yet the method still
                // returns true, so Execute still runs the bold helper.
                if (layerTable.Has(_changeContext.Layer))
                {
                    mt.Layer = _changeContext.Layer;
                }
            }

            return true;
        }
    }
}
