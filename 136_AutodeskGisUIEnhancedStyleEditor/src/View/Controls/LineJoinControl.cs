/*
 * Drop-down picker for the line join setting. The setting is stored in SelectedValue as one of
 * four quoted literals ('None', 'Bevel', 'Round', 'Miter') or as free expression text.
 * SetSelectedIndex drives the display: it sets the check marks, the image and the tooltip, and
 * writes the chosen value back. Changes that come from outside reach SetSelectedIndex through
 * OnSelectedValueChanged with m_flag set. That route only redraws the display and never opens a
 * dialog or rewrites SelectedValue. Choosing the expression item opens an expression editor built
 * from StyleContext.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Autodesk.Gis.UI.EnhancedStyleEditor.Converters;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// Interaction logic for LineJoinControl.xaml
    /// </summary>
    public partial class LineJoinControl : UserControl
    {
        public LineJoinControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Defaults to the empty string, which EnumToIndexValues maps to index 0 ('None').
        /// </summary>
        public static readonly DependencyProperty SelectedValueProperty = DependencyProperty.Register(
            "SelectedValue", typeof(string), typeof(LineJoinControl), 
            new PropertyMetadata(string.Empty, SelectedValueChanged));

        public static readonly DependencyProperty StyleContextProperty = DependencyProperty.Register(
            "StyleContext", typeof(Autodesk.Gis.UI.StyleEditor.IStyleEditorContext), typeof(LineJoinControl));

        public static readonly DependencyProperty StaticToolTipProperty = DependencyProperty.Register(
            "StaticToolTip", typeof(ToolTip), typeof(LineJoinControl), new PropertyMetadata(StaticTooltipChanged));

        private static void StaticTooltipChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            LineJoinControl c = obj as LineJoinControl;

            // The static tooltip is applied only when the control has no tooltip yet. Later swaps
            // go through SetToolTip.
            if (c.ToolTip == null)
            {
                c.ToolTip = c.StaticToolTip;
            }
        }

        private static void SelectedValueChanged(DependencyObject sender, DependencyPropertyChangedEventArgs args)
        {
            LineJoinControl c = sender as LineJoinControl;

            // A null SelectedValue is treated as empty.
            c.OnSelectedValueChanged(
                c.EnumToIndexValues(Convert.ToString(args.OldValue)),
                c.EnumToIndexValues(Convert.ToString(args.NewValue)));
        }

        /// <summary>
        /// Maps a stored value to a menu index, ignoring case. "" and "'None'" give 0, "'Bevel'"
        /// gives 1, "'Round'" gives 2 and "'Miter'" gives 3. Anything else, including unquoted
        /// words such as "Round", gives 4, the expression index.
        /// </summary>
        protected int EnumToIndexValues(string strValue)
        {
            if (strValue.Equals("'None'", StringComparison.InvariantCultureIgnoreCase)
                || strValue == string.Empty)
            {
                return 0;
            }
            else if (strValue.Equals("'Bevel'", StringComparison.InvariantCultureIgnoreCase))
            { 
                return 1;
            }
            else if (strValue.Equals("'Round'", StringComparison.InvariantCultureIgnoreCase))
            {
                return 2;
            }
            else if (strValue.Equals("'Miter'", StringComparison.InvariantCultureIgnoreCase))
            {
                return 3;
            }
            else 
            {
                return 4;
            }
        }

        protected virtual void OnSelectedValueChanged(int oldValue, int newValue)
        {
            // The flag marks this call as a reflection of the current SelectedValue. For example,
            // an outside value of "'BEVEL'" selects item 1 but stays "'BEVEL'" instead of being
            // rewritten as "'Bevel'".
            m_flag = true;
            SetSelectedIndex(newValue);
            m_flag = false;
        }

        public string SelectedValue
        {
            get { return GetValue(SelectedValueProperty) as string; }
            set { SetValue(SelectedValueProperty, value); }
        }

        internal Autodesk.Gis.UI.StyleEditor.IStyleEditorContext StyleContext
        {
            get
            { 
                GetValue(StyleContextProperty);
                return GetValue(StyleContextProperty) as Autodesk.Gis.UI.StyleEditor.IStyleEditorContext; 
            }
            set
            { 
                SetValue(StyleContextProperty, value); 
            }
        }

        public ToolTip StaticToolTip
        {
            get { return GetValue(StaticToolTipProperty) as ToolTip; }
            set { SetValue(StaticToolTipProperty, value); }
        }

        /// <summary>
        /// Passing null restores StaticToolTip, which is how every literal choice clears an
        /// expression tooltip.
        /// </summary>
        private void SetToolTip(ToolTip tooltip)
        {
            if (tooltip == null)
            {
                ToolTip = StaticToolTip;
            }
            else
            {
                ToolTip = tooltip;
            }
        }
  
        /// <summary>
        /// Entry point for both user clicks and outside value changes. It starts from the current
        /// SelectedValue, so a branch that leaves value unchanged writes the same string back.
        /// </summary>
        public void SetSelectedIndex(int index)
        {
            Check0.Visibility = Visibility.Hidden;
            Check1.Visibility = Visibility.Hidden;
            Check2.Visibility = Visibility.Hidden;
            Check3.Visibility = Visibility.Hidden;
            Check4.Visibility = Visibility.Hidden;

            // Index 4 may keep this value if the dialog is cancelled or m_flag is set.
            string value = this.SelectedValue;

            switch (index)
            {
                case 0:
                    if (!m_flag)
                    {
                        value = "'None'";
                    }
                    SetToolTip(null);
                    Check0.Visibility = Visibility.Visible;
                    ControlImage.Source = FindResource("LineJoin_None") as ImageSource; 
                    break;

                case 1:
                    if (!m_flag)
                    {
                        value = "'Bevel'";
                    }
                    SetToolTip(null);
                    Check1.Visibility = Visibility.Visible;
                    ControlImage.Source = FindResource("LineJoin_Bevel") as ImageSource; 
                    break;

                case 2:
                    if (!m_flag)
                    {
                        value = "'Round'";
                    }
                    SetToolTip(null);
                    Check2.Visibility = Visibility.Visible;
                    ControlImage.Source = FindResource("LineJoin_Round") as ImageSource; 
                    break;

                case 3:
                    if (!m_flag)
                    {
                        value = "'Miter'";
                    }
                    SetToolTip(null);
                    Check3.Visibility = Visibility.Visible;
                    ControlImage.Source = FindResource("LineJoin_Miter") as ImageSource; 
                    break;

                default:
                    // Opens the expression dialog only on a user click. An outside expression
                    // value just redraws.
                    if(!m_flag)
                    {
                        if(this.ShowExpressionBuilder() == System.Windows.Forms.DialogResult.OK)
                        {
                            value = this.ValueExpression.Trim();
                        }
                    }

                    // An expression whose text equals a literal, such as "'round'", is shown as
                    // that literal's item, not as an expression.
                    if (value.Equals("'Miter'", StringComparison.OrdinalIgnoreCase))
                    {
                        SetToolTip(null);
                        Check3.Visibility = Visibility.Visible;
                        ControlImage.Source = FindResource("LineJoin_Miter") as ImageSource; 
                    }
                    else if (value.Equals("'Round'", StringComparison.OrdinalIgnoreCase))
                    {
                        SetToolTip(null);
                        Check2.Visibility = Visibility.Visible;
                        ControlImage.Source = FindResource("LineJoin_Round") as ImageSource; 
                    }
                    else if (value.Equals("'Bevel'", StringComparison.OrdinalIgnoreCase))
                    {
                        SetToolTip(null);
                        Check1.Visibility = Visibility.Visible;
                        ControlImage.Source = FindResource("LineJoin_Bevel") as ImageSource; 
                    }
                    else if (value.Equals("'None'", StringComparison.OrdinalIgnoreCase))
                    {
                        SetToolTip(null);
                        Check0.Visibility = Visibility.Visible;
                        ControlImage.Source = FindResource("LineJoin_None") as ImageSource; 
                    }
                    else
                    {
                        // The tooltip shows the expression text that is being applied.
                        ToolTip = value;
                        Check4.Visibility = Visibility.Visible;
                        ControlImage.Source = FindResource("ExpressionImage") as ImageSource; 
                    }

                    break;
            }

            if (!m_flag)
            {
                // Writing SelectedValue here raises SelectedValueChanged again. That pass runs
                // with m_flag set, so it only redraws.
                SelectedValue = value; 
            }
        }

        /// <summary>
        /// Shows a modal expression editor seeded with the current value and expecting a string
        /// result. On OK with non-blank text, it stores the untrimmed text in ValueExpression.
        /// Cancel, or OK with only whitespace, reports Cancel. Requires StyleContext to be set. The
        /// dialog is disposed on every path.
        /// </summary>
        private System.Windows.Forms.DialogResult ShowExpressionBuilder()
        {
            using (Autodesk.Gis.UI.ExpressionEditor.ExpressionEditorUI expressionEditor =
                new Autodesk.Gis.UI.ExpressionEditor.ExpressionEditorUI(
                this.StyleContext.ExpressionEditorContext, this.SelectedValue))
            {

            expressionEditor.EvaluatorContext.ExpectedResultType =
                Autodesk.Gis.UI.ExpressionEditor.ExpectedResultType.String;

            if (expressionEditor.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                if (string.IsNullOrEmpty(expressionEditor.ExpressionValue.Trim()))
                {

                    return System.Windows.Forms.DialogResult.Cancel;
                }
                else
                {
                    this.ValueExpression = expressionEditor.ExpressionValue;
                    return System.Windows.Forms.DialogResult.OK;
                }
            }
            else
            {
                return System.Windows.Forms.DialogResult.Cancel;
            }
            }
        }

        private void Item_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            StackPanel panel = sender as StackPanel;

            // Panel names map to menu indices: Item0 to Item3 give 0 to 3 and "Expression" gives
            // 4. Any other panel changes nothing, but the drop-down still closes.
            if (panel.Name == "Item0")
            {
                SetSelectedIndex(0);
            }
            else if (panel.Name == "Item1")
            {
                SetSelectedIndex(1);
            }
            else if (panel.Name == "Item2")
            {
                SetSelectedIndex(2);
            }
            else if (panel.Name == "Item3")
            {
                SetSelectedIndex(3);
            }
            else if (panel.Name == "Expression")
            {
                SetSelectedIndex(4);
            }

            TheDropDown.IsOpen = false;
        }

        /// <summary>
        /// Holds the last confirmed expression text. SetSelectedIndex trims it before storing it.
        /// </summary>
        public string ValueExpression { get; set; }
        
        /// <summary>
        /// True while an outside value is being reflected. It blocks the dialog and the write-back
        /// in SetSelectedIndex.
        /// </summary>
        private bool m_flag;
    }
}
