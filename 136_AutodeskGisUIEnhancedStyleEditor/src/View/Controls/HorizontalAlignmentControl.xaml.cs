/*
 * Drop-down picker for a text alignment value held in SelectedValue. The value is a quoted string,
 * 'Left', 'Center' or 'Right', or any other text expression built in the expression editor.
 * Changes flow both ways through SetSelectedIndex. A click on an item calls it with an index, and
 * it writes the new string to SelectedValue. A change of SelectedValue maps the string to an index
 * and calls it again with updatingFromSelectedValue set, so only the check marks, icon and tooltip
 * are refreshed. Expressions get a tooltip built from ParameterName and the expression text, while
 * the fixed choices use StaticToolTip.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;
using Autodesk.Gis.UI.StyleEditor;
using Autodesk.Gis.UI.ExpressionEditor;
using System.Windows.Media.Imaging;
using DialogResult = System.Windows.Forms.DialogResult;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// Interaction logic for HorizontalAlignmentControl.xaml
    /// </summary>
    public partial class HorizontalAlignmentControl : System.Windows.Controls.UserControl
    {
        /// <summary>
        /// Icons shown in ControlImage for the three fixed choices, loaded once per control from
        /// the assembly's resources.
        /// </summary>
        private BitmapImage horizontalAlignLeft = new BitmapImage(new System.Uri("pack://application:,,,/Autodesk.Gis.UI.EnhancedStyleEditor;component/Resources/HorizontalAlignment_Left.ico"));
        private BitmapImage horizontalAlignCenter = new BitmapImage(new System.Uri("pack://application:,,,/Autodesk.Gis.UI.EnhancedStyleEditor;component/Resources/HorizontalAlignment_Center.ico"));
        private BitmapImage horizontalAlignRight = new BitmapImage(new System.Uri("pack://application:,,,/Autodesk.Gis.UI.EnhancedStyleEditor;component/Resources/HorizontalAlignment_Right.ico"));

        public HorizontalAlignmentControl()
        {
            InitializeComponent();
        }
        #region Dependency Property

        /// <summary>
        /// dependency property for selected value of combo box item
        /// </summary>
        public static readonly DependencyProperty SelectedValueProperty = DependencyProperty.Register("SelectedValue",
                  typeof(string), typeof(HorizontalAlignmentControl), new PropertyMetadata(string.Empty, SelectedValueChanged));

        /// <summary>
        /// selected value for this combo box
        /// </summary>
        public string SelectedValue
        {
            // With the string.Empty default, an unset control reads as empty, which
            // EnumToIndexValues maps to Left.
            get { return GetValue(SelectedValueProperty) as string; }
            set { this.SetValue(SelectedValueProperty, value); }
        }

        /// <summary>
        /// dependency property for style context
        /// </summary>
        public static readonly DependencyProperty StyleContextProperty = DependencyProperty.Register("StyleContext",
              typeof(IStyleEditorContext), typeof(HorizontalAlignmentControl));

        /// <summary>
        /// style context for this control, contain all the information for feature source and schema
        /// </summary>
        public IStyleEditorContext StyleContext
        {
            get
            {
                GetValue(StyleContextProperty);
                return (IStyleEditorContext)GetValue(StyleContextProperty);
            }
            set { this.SetValue(StyleContextProperty, value); }
        }

        /// <summary>
        /// dependency property for parameter name, used to build proper tooltop
        /// </summary>
        public static readonly DependencyProperty ParameterNameProperty =
                                 DependencyProperty.Register("ParameterName", typeof(string), typeof(HorizontalAlignmentControl),
                                 new PropertyMetadata(OnParameterNameChanged));

        /// <summary>
        /// parameter name for this control
        /// </summary>
        public string ParameterName
        {
            get { return GetValue(ParameterNameProperty) as string; }
            set { this.SetValue(ParameterNameProperty, value); }
        }

        /// <summary>
        /// Re-runs the display refresh with the current value so that an expression tooltip picks
        /// up the new parameter name; old and new indexes are the same because only the visuals
        /// change.
        /// </summary>
        public static void OnParameterNameChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            HorizontalAlignmentControl control = obj as HorizontalAlignmentControl;
            control.OnSelectedValueChanged(control.EnumToIndexValues(Convert.ToString(control.SelectedValue)),
                                          control.EnumToIndexValues(Convert.ToString(control.SelectedValue)));
        }

        /// <summary>
        /// dependency property for static tooltip for this control, if selected value is not an expression, use this tooltip
        /// </summary>
        public static readonly DependencyProperty StaticToolTipProperty =
                                 DependencyProperty.Register("StaticToolTip", typeof(ToolTip), typeof(HorizontalAlignmentControl),
                                 new PropertyMetadata(null, StaticTooltipChanged));
        /// <summary>
        /// static tooltip
        /// </summary>
        public ToolTip StaticToolTip
        {
            get { return GetValue(StaticToolTipProperty) as ToolTip; }
            set { this.SetValue(StaticToolTipProperty, value); }
        }

        private static void StaticTooltipChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            HorizontalAlignmentControl control = obj as HorizontalAlignmentControl;
            // The static tooltip is applied only if the control has no tooltip yet; an existing
            // one, static or expression, stays until SetSelectedIndex next calls SetToolTip.
            if (control.ToolTip == null)
            {
                control.ToolTip = control.StaticToolTip;
            }
        }

        private static void SelectedValueChanged(DependencyObject sender, DependencyPropertyChangedEventArgs args)
        {
            HorizontalAlignmentControl control = sender as HorizontalAlignmentControl;
            // The default value is string.Empty, so OldValue is never null on the first change.
            // A null SelectedValue is treated as empty.
            control.OnSelectedValueChanged(control.EnumToIndexValues(Convert.ToString(args.OldValue)),
                                           control.EnumToIndexValues(Convert.ToString(args.NewValue)));
        }

        /// <summary>
        /// Maps the stored string to a menu index, matching without regard to case and including
        /// the single quotes. 'left' or empty gives 0, 'Center' 1 and 'Right' 2. Anything else
        /// gives 3, such as Left without quotes or any expression.
        /// </summary>
        protected int EnumToIndexValues(string strValue)
        {
            if (strValue.Equals("'Left'", StringComparison.OrdinalIgnoreCase) || strValue == string.Empty)
            {
                return 0;
            }
            else if ((strValue.Equals("'Center'", StringComparison.OrdinalIgnoreCase)))
                return 1;
            else if (strValue.Equals("'Right'", StringComparison.OrdinalIgnoreCase))
            {
                return 2;
            }
            return 3;
        }

        protected virtual void OnSelectedValueChanged(int oldValue, int newValue)
        {
            // With updatingFromSelectedValue set, SetSelectedIndex only updates the visuals. It does not write
            // SelectedValue back or open the expression builder, which avoids re-entering this
            // callback.
            updatingFromSelectedValue = true;
            //select index with new value
            SetSelectedIndex(newValue);
            // Cleared so that later item clicks again write SelectedValue and can open the
            // expression builder.
            updatingFromSelectedValue = false;
        }
        #endregion
        private bool updatingFromSelectedValue;
        /// <summary>
        /// Set by ShowExpressionBuilder to the text last accepted in the editor, untrimmed;
        /// SetSelectedIndex trims it before storing it.
        /// </summary>
        public string ValueExpression { get; set; }
        /// <summary>
        /// A null argument means falling back to StaticToolTip, which is what all fixed alignments
        /// use.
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
        /// Indexes 0 to 2 select a fixed alignment, and any other index takes the expression path.
        /// All four check marks are hidden first, and each branch below shows exactly one.
        /// </summary>
        public void SetSelectedIndex(int index)
        {
            this.Check0.Visibility = System.Windows.Visibility.Hidden;
            this.Check1.Visibility = System.Windows.Visibility.Hidden;
            this.Check2.Visibility = System.Windows.Visibility.Hidden;
            this.Check3.Visibility = System.Windows.Visibility.Hidden;

            // Starts from the current value so that, while updatingFromSelectedValue is set, the default branch can
            // inspect the bound expression as it is.
            string value = this.SelectedValue;
            // Example: clicking Item1 sets value to 'Center', shows Check1 and the center icon,
            // then writes 'Center' to SelectedValue. That re-enters here with index 1 and the flag
            // set, and this time only redraws.
            switch (index)
            {
                case 0:
                    if (!updatingFromSelectedValue)
                    {
                        value = "'Left'";
                    }
                    SetToolTip(null);
                    this.Check0.Visibility = System.Windows.Visibility.Visible;
                    this.ControlImage.Source = horizontalAlignLeft;
                    break;
                case 1:
                    if (!updatingFromSelectedValue)
                    {
                        value = "'Center'";
                    }
                    SetToolTip(null);
                    this.Check1.Visibility = System.Windows.Visibility.Visible;
                    this.ControlImage.Source = horizontalAlignCenter;
                    break;
                case 2:
                    if (!updatingFromSelectedValue)
                    {
                        value = "'Right'";
                    }
                    SetToolTip(null);
                    this.Check2.Visibility = System.Windows.Visibility.Visible;
                    this.ControlImage.Source = horizontalAlignRight;
                    break;
                // Reached from the Expression item, or from a SelectedValue whose text is none of
                // the fixed quoted values.
                default:
                    if (!updatingFromSelectedValue)
                    {
                        if (ShowExpressionBuilder() == DialogResult.OK)
                        {
                            value = ValueExpression.Trim();
                        }
                    }
                    // An accepted expression may itself be a fixed alignment, such as typing
                    // 'Right' in the editor, so it is re-checked and shown with the fixed check
                    // mark and icon. A cancelled dialog keeps the previous value, which is
                    // classified the same way.
                    if (value.Equals("'Right'", StringComparison.OrdinalIgnoreCase))
                    {
                        SetToolTip(null);
                        this.Check2.Visibility = System.Windows.Visibility.Visible;
                        this.ControlImage.Source = horizontalAlignRight;
                    }
                    else if (value.Equals("'Center'", StringComparison.OrdinalIgnoreCase))
                    {
                        SetToolTip(null);
                        this.Check1.Visibility = System.Windows.Visibility.Visible;
                        this.ControlImage.Source = horizontalAlignCenter;
                    }
                    else if (value.Equals("'Left'", StringComparison.OrdinalIgnoreCase) || value == string.Empty)
                    {
                        SetToolTip(null);
                        this.Check0.Visibility = System.Windows.Visibility.Visible;
                        this.ControlImage.Source = horizontalAlignLeft;
                    }
                    else
                    {
                        // Any other text is shown as an expression: the fourth check mark, the
                        // ExpressionImage resource, and a tooltip naming the parameter and quoting
                        // the expression.
                        SetToolTip(new ParameterTooltip(this.ParameterName, value));

                        this.Check3.Visibility = System.Windows.Visibility.Visible;
                        this.ControlImage.Source = this.FindResource("ExpressionImage") as ImageSource;
                    }
                    break;
            }
            // Writing back here raises SelectedValueChanged, which calls this method again with
            // updatingFromSelectedValue set.
            if (!updatingFromSelectedValue)
            {
                this.SelectedValue = value;
            }
        }

        private DialogResult ShowExpressionBuilder()
        {
            // The editor opens on the current SelectedValue and expects a text result; the using
            // block disposes it after the modal dialog closes.
            using (ExpressionEditorUI expressionEditor = new ExpressionEditorUI(this.StyleContext.ExpressionEditorContext, this.SelectedValue))
            {
            expressionEditor.EvaluatorContext.ExpectedResultType = ExpectedResultType.Text;
            if (expressionEditor.ShowDialog() == DialogResult.OK)
            {
                // Whitespace-only input counts as a cancel, so SelectedValue is left unchanged
                // rather than set to an empty string that would read as Left.
                if (string.IsNullOrEmpty(expressionEditor.ExpressionValue.Trim()))
                {
                    return DialogResult.Cancel;
                }
                this.ValueExpression = expressionEditor.ExpressionValue;
                return DialogResult.OK;
            }
            return DialogResult.Cancel;
            }
        }

        /// <summary>
        /// Shared click handler for the four drop-down rows, told apart by element Name; the
        /// drop-down closes after any click, even one from an element with another name.
        /// </summary>
        private void Item_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            FrameworkElement element = sender as FrameworkElement;
            if (element.Name == "Item0")
            {
                SetSelectedIndex(0);
            }
            else if (element.Name == "Item1")
            {
                SetSelectedIndex(1);
            }
            else if (element.Name == "Item2")
            {
                SetSelectedIndex(2);
            }
            else if (element.Name == "Expression")
            {
                SetSelectedIndex(3);
            }

            this.TheDropDown.IsOpen = false;
        }

    }
}
