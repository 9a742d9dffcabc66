/*
 * Implements a drop-down picker for a line cap value, held as a quoted string such as 'Round' or
 * as an arbitrary expression, showing a check mark and image for the current choice. Clicks on the
 * drop-down items go through SetSelectedIndex, which may open the expression editor and then
 * writes the resulting string to SelectedValue. Outside changes to SelectedValue go the other way:
 * they are mapped to an index and passed to SetSelectedIndex with _flag raised, so only the
 * visuals update. The shared _flag field is what keeps these two paths from feeding back into each
 * other.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using Autodesk.Gis.ObjectModels.SymbolDefinition.Applications;
using Autodesk.Gis.ObjectModels.SymbolDefinition.GeometryNodes;
using Autodesk.Gis.ObjectModels.SymbolDefinition.ElementNodes;
using Autodesk.Gis.ObjectModels.SymbolDefinition.Visitors;
using System.Windows.Controls.Primitives;
using Autodesk.Gis.UI.ExpressionEditor;
using Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{   
    /// <summary>
    /// Interaction logic for LineCapControl.xaml
    /// </summary>
    public partial class LineCapControl : UserControl
    {
        #region Private Vars
        /// <summary>
        /// True only while OnSelectedValueChanged is syncing the visuals to a new SelectedValue;
        /// while set, SetSelectedIndex neither opens the expression editor nor writes SelectedValue
        /// back.
        /// </summary>
        private bool _flag = false;
        #endregion


        public LineCapControl()
            : base()
        {
            InitializeComponent();
        }


        #region SelectedValueProperty
        /// <summary>
        /// Default is the empty string, which EnumToIndexValues treats like 'None'; every change
        /// runs SelectedValueChanged.
        /// </summary>
        public static readonly DependencyProperty SelectedValueProperty = DependencyProperty.Register(
          "SelectedValue", typeof(string), typeof(LineCapControl),
          new PropertyMetadata(string.Empty, SelectedValueChanged));
            
        /// <summary>
        /// Applies the static tooltip only when the control has no tooltip yet, so an expression
        /// tooltip already shown is not replaced.
        /// </summary>
        private static void StaticTooltipChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            LineCapControl control = obj as LineCapControl;
            if (control.ToolTip == null)
            {
                control.ToolTip = control.StaticToolTip;
            }
        }
        /// <summary>
        /// Convert.ToString turns a null old or new value into an empty string, so null maps to
        /// index 0 just like 'None'.
        /// </summary>
        private static void SelectedValueChanged(DependencyObject sender, DependencyPropertyChangedEventArgs args)
        {
            LineCapControl theButton = sender as LineCapControl;
            theButton.OnSelectedValueChanged(theButton.EnumToIndexValues(Convert.ToString(args.OldValue)), theButton.EnumToIndexValues(Convert.ToString(args.NewValue)));
        }

        /// <summary>
        /// Maps the quoted cap names to item indices, ignoring case: "'round'" gives 1, "" gives 0.
        /// Any other text, including an unquoted Round, gives 4, the expression item.
        /// </summary>
        protected int EnumToIndexValues(string strValue)
        {
            if (strValue.Equals("'None'", StringComparison.InvariantCultureIgnoreCase) || strValue == string.Empty)
                return 0;
            else if (strValue.Equals("'Round'", StringComparison.InvariantCultureIgnoreCase))
                return 1;
            else if (strValue.Equals("'Triangle'", StringComparison.InvariantCultureIgnoreCase))
                return 2;
            else if (strValue.Equals("'Square'", StringComparison.InvariantCultureIgnoreCase))
                return 3;
            else
                return 4;
        }
        /// <summary>
        /// Raises _flag around the call so the update only redraws; without it a property change
        /// could reopen the expression editor or set SelectedValue again.
        /// </summary>
        protected virtual void OnSelectedValueChanged(int oldValue, int newValue)
        {
            _flag = true;
            SetSelectedIndex(newValue);
            _flag = false;
        }

        public string SelectedValue
        {
            get { return GetValue(SelectedValueProperty) as string; }
            set { SetValue(SelectedValueProperty, value); }
        }

        #endregion

        #region StyleContextProperty
        public static readonly DependencyProperty StyleContextProperty = DependencyProperty.Register(
         "StyleContext", typeof(Autodesk.Gis.UI.StyleEditor.IStyleEditorContext), typeof(LineCapControl));

        internal IStyleEditorContext StyleContext
        {
            get { GetValue(StyleContextProperty); return (GetValue(StyleContextProperty) as IStyleEditorContext); }
            set { SetValue(StyleContextProperty, value); }
        }
        #endregion

        #region ValueExpressionProperty
        /// <summary>
        /// Tooltip restored by SetToolTip(null) whenever a fixed cap is shown; setting it only
        /// takes effect at once if no tooltip is present.
        /// </summary>
        public static readonly DependencyProperty StaticToolTipProperty = DependencyProperty.Register("StaticToolTip",
      typeof(ToolTip), typeof(LineCapControl), new PropertyMetadata(null, new PropertyChangedCallback(StaticTooltipChanged)));


        /// <summary>
        /// Plain property, not a dependency property; ShowExpressionBuilder fills it on OK and the
        /// expression branch of SetSelectedIndex reads it.
        /// </summary>
        public string ValueExpression { get; set; }

        public ToolTip StaticToolTip
        {
            get { return GetValue(StaticToolTipProperty) as ToolTip; }
            set { SetValue(StaticToolTipProperty, value); }
        }
       
        #endregion

        #region UpdateValue Method
        /// <summary>
        /// Index 0 to 3 picks a fixed cap and any other index takes the expression path. On a user
        /// click (_flag false) the chosen string is written to SelectedValue at the end. That write
        /// raises SelectedValueChanged and re-enters this method with _flag true, but only if the
        /// value actually changed.
        /// </summary>
        public void SetSelectedIndex(int index)
        {
            // Clears every check mark first so exactly one is shown after the switch.
            Check0.Visibility = Visibility.Hidden;
            Check1.Visibility = Visibility.Hidden;
            Check2.Visibility = Visibility.Hidden;
            Check3.Visibility = Visibility.Hidden;
            Check4.Visibility = Visibility.Hidden;
            // Starts from the current value, which is what stays in force during a property sync
            // or when the expression editor is cancelled.
            string valueAttribute = this.SelectedValue;
            switch (index)
            {
                case 0:
                    if (!_flag)
                        valueAttribute = "'None'";
                    SetToolTip(null);
                    Check0.Visibility = Visibility.Visible;
                    ControlImage.Source = this.FindResource("LineCap_None") as ImageSource;
                    break;
                case 1:
                    if (!_flag)
                        valueAttribute = "'Round'";
                    SetToolTip(null);
                    Check1.Visibility = Visibility.Visible;
                    ControlImage.Source = this.FindResource("LineCap_Round") as ImageSource;
                    break;
                case 2:
                    if (!_flag)
                        valueAttribute = "'Triangle'";
                    SetToolTip(null);
                    Check2.Visibility = Visibility.Visible;
                    ControlImage.Source = this.FindResource("LineCap_Triangle") as ImageSource;
                    break;
                case 3:
                    if (!_flag)
                        valueAttribute = "'Square'";
                    SetToolTip(null);
                    Check3.Visibility = Visibility.Visible;
                    ControlImage.Source = this.FindResource("LineCap_Square") as ImageSource;
                    break;
                default:
                    {
                        // The editor opens only on a user click; on OK the trimmed expression
                        // replaces the value, otherwise the current SelectedValue is kept.
                        if (!_flag)
                            if (this.ShowExpressionBuilder() == System.Windows.Forms.DialogResult.OK)
                                valueAttribute = ValueExpression.Trim();

                        // These checks cover a kept or entered value that is really a fixed cap.
                        // For example, with SelectedValue 'Square' and the editor cancelled, the
                        // control keeps showing the Square check and image instead of switching to
                        // the expression view.
                        if (valueAttribute.Equals("'Square'", StringComparison.OrdinalIgnoreCase))
                        {
                            SetToolTip(null);
                            Check3.Visibility = Visibility.Visible;
                            ControlImage.Source = this.FindResource("LineCap_Square") as ImageSource;
                            break;
                        }
                        if (valueAttribute.Equals("'Triangle'", StringComparison.OrdinalIgnoreCase))
                        {
                            SetToolTip(null);
                            Check2.Visibility = Visibility.Visible;
                            ControlImage.Source = this.FindResource("LineCap_Triangle") as ImageSource;
                            break;
                        }
                        if (valueAttribute.Equals("'Round'", StringComparison.OrdinalIgnoreCase))
                        {
                            SetToolTip(null);
                            Check1.Visibility = Visibility.Visible;
                            ControlImage.Source = this.FindResource("LineCap_Round") as ImageSource;
                            break;
                        }
                        if (valueAttribute.Equals("'None'", StringComparison.OrdinalIgnoreCase))
                        {
                            SetToolTip(null);
                            Check0.Visibility = Visibility.Visible;
                            ControlImage.Source = this.FindResource("LineCap_None") as ImageSource;
                            break;
                        }
                        else
                        {
                            // Any other value is shown as an expression, with that value as
                            // the tooltip.
                            this.ToolTip = valueAttribute;
                            Check4.Visibility = Visibility.Visible;
                            ControlImage.Source = this.FindResource("ExpressionImage") as ImageSource;
                            break;
                        }
                    }
            }
            // Skipped during a property sync, since the value already came from SelectedValue
            // there.
            if (!_flag)
                SelectedValue = valueAttribute;
        }

      


        /// <summary>
        /// Passing null restores StaticToolTip, which replaces any expression tooltip set earlier.
        /// </summary>
        private void SetToolTip(ToolTip tooltip)
        {
            if (tooltip == null)
            {
                this.ToolTip = StaticToolTip;
                return;
            }
            this.ToolTip = tooltip;
        }

       
        /// <summary>
        /// Opens the expression editor seeded with the current SelectedValue and asking for a
        /// string result. It returns OK only when the user confirms a non-blank expression, which
        /// it first stores in ValueExpression.
        /// </summary>
        private System.Windows.Forms.DialogResult ShowExpressionBuilder()
        {
            using (ExpressionEditorUI  expressionEditor = new ExpressionEditorUI(this.StyleContext.ExpressionEditorContext, this.SelectedValue))
            {
            expressionEditor.EvaluatorContext.ExpectedResultType = ExpectedResultType.StringExpression;
            if (expressionEditor.ShowDialog () == System.Windows.Forms.DialogResult.OK)
            {
                // A blank or whitespace-only expression counts as a cancel, so SelectedValue is
                // never set to an empty expression from here.
                if (string.IsNullOrEmpty(expressionEditor.ExpressionValue.Trim()))
                    return System.Windows.Forms.DialogResult.Cancel;

                this.ValueExpression = expressionEditor.ExpressionValue;
                return System.Windows.Forms.DialogResult.OK;
            }
            return System.Windows.Forms.DialogResult.Cancel;
            }
        }
        #endregion

        /// <summary>
        /// Maps the clicked StackPanel's name to an index, with "Expression" giving 4. A panel with
        /// any other name selects nothing.
        /// </summary>
        private void Item_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            StackPanel theControlItem = sender as StackPanel;
            if (theControlItem.Name == "Item0")
                this.SetSelectedIndex(0);
            else if (theControlItem.Name == "Item1")
                this.SetSelectedIndex(1);
            else if (theControlItem.Name == "Item2")
                this.SetSelectedIndex(2);
            else if (theControlItem.Name == "Item3")
                this.SetSelectedIndex(3);
            else if (theControlItem.Name == "Expression")
                this.SetSelectedIndex(4);
            // Closes the drop-down whatever was clicked; for the expression item this runs only
            // after the modal editor has returned.
            this.TheDropDown.IsOpen = false;
        }
    }
}
