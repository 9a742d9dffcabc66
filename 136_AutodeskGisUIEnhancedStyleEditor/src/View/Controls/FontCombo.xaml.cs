/*
 * Combo box that edits a font parameter held as the string SelectedFont, which is either a quoted
 * family name such as 'Arial' or an expression. The list holds every system font family followed
 * by one shared Expression item. SelectedFontChanged maps the string onto an item, and
 * OnSelectionChanged maps a picked item back to the string. Picking the expression item opens the
 * expression editor. While _flagFontChanging is set, selection changes made by code neither open
 * the editor nor write SelectedFont. The tooltip shows the expression for expression values and
 * StaticToolTip otherwise.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using System.Windows.Media;
    using Autodesk.Gis.UI.StyleEditor;
    using Autodesk.Gis.UI.ExpressionEditor;

    public partial class FontCombo : ComboBox
    {
        // Sets all the known available fonts in this system.
        private static ICollection<FontFamily> _fonts = Fonts.SystemFontFamilies;

        #region Dependency Properties

        public static readonly DependencyProperty StyleContextProperty =
            DependencyProperty.Register("StyleContext", typeof(IStyleEditorContext), typeof(FontCombo), new PropertyMetadata(new PropertyChangedCallback(StyleContextChanged)));

        public static readonly DependencyProperty SelectedFontProperty =
            DependencyProperty.Register("SelectedFont", typeof(string), typeof(FontCombo), new PropertyMetadata(new PropertyChangedCallback(SelectedFontChanged)));

        public static readonly DependencyProperty ParameterNameProperty =
             DependencyProperty.Register("ParameterName", typeof(string), typeof(FontCombo));

        public static readonly DependencyProperty StaticToolTipProperty =
            DependencyProperty.Register("StaticToolTip", typeof(ToolTip), typeof(FontCombo), new PropertyMetadata(null, StaticTooltipChanged));

        #endregion
          
        #region Constructor

        /// <summary>
        /// Fonts come first and the expression item last, so the expression entry always sits at
        /// the end of the list.
        /// </summary>
        public FontCombo()
        {
            this.InitializeComponent();

            foreach (FontFamily font in FontCombo.FontCollection)
            {
                this.Items.Add(font);
            }

            this.Items.Add(_fontExpr);
        }


        /// <summary>
        /// Applies StaticToolTip only when no tooltip is set yet, so an expression tooltip already
        /// shown is left in place.
        /// </summary>
        private static void StaticTooltipChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            FontCombo theCombo = obj as FontCombo;
            if (theCombo.ToolTip == null)
            {
                theCombo.ToolTip = theCombo.StaticToolTip;
            }
        }

        #endregion

        public static ICollection<FontFamily> FontCollection
        {
            get { return _fonts; }
        }

        #region Controller

        /// <summary>
        /// While true, the SelectedFont setter drops writes and OnSelectionChanged skips the editor
        /// dialog. It is reset to false after each programmatic selection.
        /// </summary>
        private bool _flagFontChanging = false;

        /// <summary>
        /// One Expression instance per combo, updated in place, so the list only ever holds a
        /// single expression entry.
        /// </summary>
        Expression _fontExpr = new Expression("");

        private static void StyleContextChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
        }

        private static void SelectedFontChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            FontCombo theCombo = obj as FontCombo;

            if (args.NewValue != null && args.NewValue != args.OldValue)
            {
                String fontValue = args.NewValue.ToString();
                fontValue = fontValue.Trim();

                // A value wrapped in single quotes is a font name. Trim strips all surrounding
                // quotes, so 'Arial' looks up Arial by exact, case-sensitive match against each
                // family's Source.
                if (fontValue.StartsWith("'") && fontValue.EndsWith("'"))
                {
                    string fontName = fontValue.Trim('\'');
                    // *** Font family

                    IEnumerable<FontFamily> findFonts = FontCollection.Where(font => font.Source == fontName);

                    // If no family matches, the selection is cleared rather than set to a default.
                    if(findFonts.Count()==0)
                    {
                        // The flag is set only on the first assignment, when the old value is
                        // null. On later changes the selection handler writes the same quoted name
                        // back, which leaves the property unchanged.
                        if (args.OldValue == null)
                        {
                            theCombo._flagFontChanging = true;
                        }
                        theCombo.SelectedItem = null;
                        theCombo._flagFontChanging = false;
                        return;
                    }
        
                    if (args.OldValue == null)
                    {
                        theCombo._flagFontChanging = true;
                    }
                    theCombo.SelectedItem = findFonts.First();
                    theCombo._flagFontChanging = false;
                }
                else
                {
                    // *** Font expression
                    
                    theCombo._fontExpr.ExpressionString = args.NewValue.ToString();

                    // An expression always selects the expression item with the flag set, so
                    // setting the value through a binding never pops up the editor.
                    theCombo._flagFontChanging = true;
                    theCombo.SelectedItem = theCombo._fontExpr;
                    theCombo._flagFontChanging = false;
                }
            }
        }

        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);
            // A selection cleared to nothing needs no mapping back.
            if (e.AddedItems.Count == 0)
            {
                return;
            }

            if (e.AddedItems[0] is Expression)
            {
                if (!_flagFontChanging)
                {
                    string orignalFont = this.SelectedFont;

                    Autodesk.Gis.UI.ExpressionEditor.ExpressionEditorUI expression = new Autodesk.Gis.UI.ExpressionEditor.ExpressionEditorUI(this.StyleContext.ExpressionEditorContext, this.SelectedFont);
                    expression.EvaluatorContext.ExpectedResultType = ExpectedResultType.String;

                    // On Cancel, or on a blank expression that ShowExpressionBuilder reports as
                    // Cancel, the previously selected item (or none) is restored along with the
                    // static tooltip.
                    if (ShowExpressionBuilder() != System.Windows.Forms.DialogResult.OK)
                    {
                        // Forces selection when cancel
                        if (e.RemovedItems.Count > 0)
                        {
                            this.SelectedItem = e.RemovedItems[0];
                        }
                        else
                        {
                            this.SelectedItem = null;
                        }
                        SetToolTip(null);
                        return;
                    }

                    // Confirming an unchanged value reverts to the previous item without updating
                    // the tooltip.
                    if (this.SelectedFont == orignalFont)
                    {
                        this.SelectedItem = (e.RemovedItems.Count > 0) ? e.RemovedItems[0] : null;
                        return;
                    }

                    SetToolTip(new ParameterTooltip(this.ParameterName, _fontExpr.ExpressionString));
                }
            }
            else
            {
                FontFamily selFont = e.AddedItems[0] as FontFamily;
                // A picked font is stored quoted, so Segoe UI becomes 'Segoe UI', the form
                // SelectedFontChanged recognises as a font name.
                this.SelectedFont = String.Format("'{0}'", selFont.Source);
                SetToolTip(null);
            }
        }

        /// <summary>
        /// Clicking a TextBlock outside a FontFamily item's presenter opens the expression editor,
        /// and a cancel marks the click handled. Clicking a DockPanel while the expression item is
        /// selected reopens the editor, since reselecting the same item raises no selection change.
        /// </summary>
        protected override void OnPreviewMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            base.OnPreviewMouseLeftButtonUp(e);
            if (e.OriginalSource is TextBlock)
            {
                FrameworkElement text = e.OriginalSource as FrameworkElement;
                text = text.Parent as FrameworkElement;
                ContentPresenter contentPrsnt = text.TemplatedParent as ContentPresenter;
                if ((contentPrsnt == null) || !(contentPrsnt.Content is FontFamily))
                {
                    if (this.ShowExpressionBuilder() != System.Windows.Forms.DialogResult.OK)
                    {
                        e.Handled = true;
                    }
                }
            }
            else if (e.OriginalSource is DockPanel)
            {
                if (this.SelectedItem is Expression)
                {
                    this.ShowExpressionBuilder();
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Opens the editor seeded with the current SelectedFont and a String result type; a blank
        /// result counts as Cancel. On OK the text goes into _fontExpr and SelectedFont. For an
        /// unquoted expression this re-enters SelectedFontChanged, which reselects the expression
        /// item with the flag set, so no second dialog opens.
        /// </summary>
        private System.Windows.Forms.DialogResult ShowExpressionBuilder()
        {
            using (Autodesk.Gis.UI.ExpressionEditor.ExpressionEditorUI expression = new Autodesk.Gis.UI.ExpressionEditor.ExpressionEditorUI(this.StyleContext.ExpressionEditorContext, this.SelectedFont))
            {
                expression.EvaluatorContext.ExpectedResultType = ExpectedResultType.String;

                if (expression.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    if (string.IsNullOrEmpty(expression.ExpressionValue.Trim()))
                    {
                        return System.Windows.Forms.DialogResult.Cancel;
                    }

                    _fontExpr.ExpressionString = expression.ExpressionValue;
                    this.SelectedFont = _fontExpr.ExpressionString;

                    return System.Windows.Forms.DialogResult.OK;
                }

                return System.Windows.Forms.DialogResult.Cancel;
            }
        }

        #endregion

        /// Dependency property StyleContext
        public IStyleEditorContext StyleContext
        {
            get { GetValue(StyleContextProperty); return GetValue(StyleContextProperty) as IStyleEditorContext; }
            set { SetValue(StyleContextProperty, value); }
        }

        /// Dependency property Font
        public string SelectedFont
        {
            get { return GetValue(SelectedFontProperty) as string; }
            // Writes are ignored while _flagFontChanging is set, so the echo from a programmatic
            // selection cannot overwrite the value being applied.
            set { 
                if (!this._flagFontChanging)
                {
                    SetValue(SelectedFontProperty, value);
                }
            }
        }

        /// Dependency property ParameterName
        public string ParameterName
        {
            get { return GetValue(ParameterNameProperty) as string; }
            set { SetValue(ParameterNameProperty, value); }
        }

        /// Dependency property StaticToolTip
        public ToolTip StaticToolTip
        {
            get { return GetValue(StaticToolTipProperty) as ToolTip; }
            set { SetValue(StaticToolTipProperty, value); }
        }


        /// <summary>
        /// A null tooltip restores StaticToolTip.
        /// </summary>
        void SetToolTip(ToolTip tooltip)
        {
            if (tooltip == null)
            {
                this.ToolTip = StaticToolTip;
            }
            else
            {
                this.ToolTip = tooltip;
            }
        }
    }
}
