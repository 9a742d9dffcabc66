/*
 * Lets the user pick the text for a text property from a drop-down of feature class property
 * names, a static text entry and an expression entry, and keeps that choice in sync with the bound
 * SelectedTextValue string. When StyleContext is set, the item list is filled: each class's
 * property names in sorted order, then StaticText, then the shared Expression item last. A new
 * SelectedTextValue is mapped back to one of these items. User picks flow the other way through
 * OnSelectionChanged. Choosing the Expression item opens the expression editor through
 * ShowExpressionBuilder, and _internalUpdate tells user picks apart from selections the code makes
 * itself.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using Autodesk.Gis.UI.StyleEditor;
using System.Text.RegularExpressions;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// This represents the Combobox for  text property
    /// </summary>
    public partial class PropertyCombo : ComboBox, INotifyPropertyChanged
    {
        /// <summary>
        /// While true, OnSelectionChanged treats a selection of the Expression item as made by code
        /// and does not open the expression editor.
        /// </summary>
        bool _internalUpdate = false;
        /// <summary>
        /// Backing field for IsStaticText; it is only written through that property, so each change
        /// raises PropertyChanged.
        /// </summary>
        bool _isStaticText = false;

        #region Constructors

        public PropertyCombo()
        {
            InitializeComponent();
            this.ItemTemplateSelector = new MarkupTemplateSelector();
        }

        #endregion

        #region Dependency Properties

        /// <summary>
        /// Setting this property fills the item list through StyleContextChanged;
        /// ShowExpressionBuilder also reads its ExpressionEditorContext.
        /// </summary>
        public static readonly DependencyProperty StyleContextProperty =
            DependencyProperty.Register("StyleContext", typeof(IStyleEditorContext), typeof(PropertyCombo),
            new PropertyMetadata(new PropertyChangedCallback(StyleContextChanged)));

        /// <summary>
        /// Holds the text chosen for the property: a property name, a ToString("name") call, a
        /// single-quoted literal or an expression. A change is mapped back to an item by
        /// SelectedTextValueChanged.
        /// </summary>
        public static readonly DependencyProperty SelectedTextValueProperty =
            DependencyProperty.Register("SelectedTextValue", typeof(string), typeof(PropertyCombo),
            new PropertyMetadata(new PropertyChangedCallback(SelectedTextValueChanged)));

        #endregion

        #region Follow the definition of Autodesk.Gis.ObjectModels.SymbolDefinition.Expression
        /// <summary>
        /// The single Expression item is always added last to Items. Its ExpressionString is
        /// overwritten in place rather than a new item being created.
        /// </summary>
        Expression _expr = new Expression("");
        #endregion

        #region Event Handlers

        /// <summary>
        /// Runs when StyleContext changes to a non-null value and appends items to the existing
        /// list. Duplicate property names within one class would make SortedList.Add throw.
        /// </summary>
        private static void StyleContextChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            PropertyCombo me = obj as PropertyCombo;
            if (me.StyleContext != null)
            {
                me._internalUpdate = true;

                // Add the fdo class properties
                ArrayList extendedFdoClasses = me.StyleContext.ExpressionEditorContext.ExtendedFdoClasses;
                foreach (Autodesk.Gis.UI.ExpressionEditor.ExtendedFdoClass extendedFdoClass in extendedFdoClasses)
                {
                    // The SortedList orders each class's property names by key before they are
                    // added, so names are sorted within a class but classes keep their given
                    // order.
                    SortedList<string, FdoClassPropertyHolder> sortedPropList = new SortedList<string,FdoClassPropertyHolder>();
                    foreach (string fdoClassProperty in extendedFdoClass.ExtendedClassProperties.Keys)
                    {
                        sortedPropList.Add(fdoClassProperty, new FdoClassPropertyHolder(fdoClassProperty,extendedFdoClass.ExtendedClassProperties[fdoClassProperty]) );
                    }

                    foreach (KeyValuePair<string, FdoClassPropertyHolder> propPair in sortedPropList)
                    {
                        me.Items.Add(propPair.Value);
                    }
                }
                
                //Add static text and expression
                me.Items.Add(new StaticText());
                // The Expression item must stay last and StaticText second to last: the code uses
                // Items.Count - 1 and Items.Count - 2 to find them.
                me.Items.Add(me._expr);

                me._internalUpdate = false;
            }
        }

        /// <summary>
        /// Finds the item for a new text value. A single-quoted literal selects StaticText. A name
        /// that matches a property directly, or inside ToString(...), selects that property.
        /// Anything else becomes the Expression item's text.
        /// </summary>
        private static void SelectedTextValueChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            PropertyCombo me = obj as PropertyCombo;

            if (args.NewValue == null)
                return;

            //Indicate whether the selected value matches any predefined item
            bool _bMatchItem = false;
            //combo selected value
            string inValue = args.NewValue.ToString();              
            
            string selectedText = inValue.Trim();
            //For percentage/length/angle parameter with a list of values - delimited by |
            if (selectedText.Contains("|"))
            {
                // A value containing "|" is stored wrapped in double quotes by the
                // SelectedTextValue setter, so the quotes are stripped here before matching. For
                // example, "\"10|20\"" becomes "10|20". TrimStart and TrimEnd remove every leading
                // and trailing quote, not just one.
                if (selectedText.StartsWith("\"") && selectedText.EndsWith("\""))
                {
                    selectedText = selectedText.TrimEnd('\"');
                    selectedText = selectedText.TrimStart('\"');
                }
            }
            // For example, 'Hello' selects Items[Count - 2], the StaticText entry. This only sets
            // SelectedIndex, so the Expression item's text is left unchanged.
            if (selectedText.StartsWith("'") && selectedText.EndsWith("'"))
            {
                me.SelectedIndex = me.Items.Count - 2;
                me._internalUpdate = false;
                _bMatchItem = true;
            }
            string _selectedText = selectedText.ToLower();
            if (!_bMatchItem)
            {
                // The bound Count - 2 skips the StaticText and Expression items, so only property
                // names are compared.
                for (int i = 0; i < me.Items.Count - 2; i++)
                {
                    if (me.Items[i].ToString().Equals(_selectedText, StringComparison.OrdinalIgnoreCase))
                    {
                        me.SelectedIndex = i;
                        me._internalUpdate = false;
                        _bMatchItem = true;
                        break; //Hit
                    }
                    else
                    {
                        // The field name is escaped before it is inserted into the pattern, so it
                        // matches literally.
                        Regex reg1 = new Regex(@"^\s*tostring\s*\(\s*\""?\s*" + Regex.Escape(me.Items[i].ToString().ToLower()) + @"\s*\""?\s*\)\s*$");
                        // Matches the ToString form written for non-string properties, ignoring
                        // spaces and quotes. For example, for item "Area" the value "ToString(
                        // \"AREA\" )" becomes lowercase "tostring( \"area\" )" and matches, so
                        // index i is selected.
                        if (reg1.IsMatch(_selectedText)) 
                        {
                            me.SelectedIndex = i;
                            me._internalUpdate = false;
                            _bMatchItem = true;
                            break; //Hit
                        }
                    }
                }
            }
            // No property or literal matched, so the raw value, untrimmed and with any quotes left
            // in, becomes the expression text.
            if (!_bMatchItem)
            {
                //If doesn't match any predefined item, it's an expression
                me._expr.ExpressionString = args.NewValue.ToString();

                // The flag stops OnSelectionChanged from opening the expression editor again for
                // this selection made by code.
                me._internalUpdate = true;
                me.SelectedItem = me._expr;
                me._internalUpdate = false;
                me.ToolTip = me._expr.ExpressionString;
            }
        }
        #endregion

        #region Overrides

        /// <summary>
        /// Reacts to selections. Expression opens the editor only on a user pick. StaticText only
        /// sets IsStaticText. A property item writes its name, or a ToString call, into
        /// SelectedTextValue.
        /// </summary>
        protected override void OnSelectionChanged(System.Windows.Controls.SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);

            if(e.AddedItems.Count == 0)
                return;			

            if (e.AddedItems[0] is Expression)
            {
                if (_internalUpdate == false)
                {
                    string oldText = SelectedTextValue;

                    // Expression builder may return cancel for some reasons, issue happen if revert the last selection, When user click other field rather then expression, the return is cancel, and it will rise a silent issue.
                    if (ShowExpressionBuilder() == System.Windows.Forms.DialogResult.OK)
                    {                        
                        // The editor returned OK but the text did not change. This happens because
                        // ShowExpressionBuilder already stored the value through
                        // SelectedTextValue, and an equal value raises no change callback. In that
                        // case the previous item is put back instead of leaving Expression
                        // selected.
                        if (SelectedTextValue == oldText)
                            this.SelectedItem = e.RemovedItems.Count > 0 ? e.RemovedItems[0] : null;
                        else
                            this.ToolTip = this._expr.ExpressionString;
                    }
                    else
                    {
                        // On cancel, the item that was selected before is restored, or the
                        // selection is cleared if there was none.
                        if (e.RemovedItems.Count > 0)
                            this.SelectedItem = e.RemovedItems[0];
                        else
                            this.SelectedItem = null;
                        this.ToolTip = null;
                    }
                    
                }
                IsStaticText = false;
                return;
            }

            if (e.AddedItems[0] is StaticText)
            {   
                IsStaticText = true;
                return;
            }
            FdoClassPropertyHolder prop = e.AddedItems[0] as FdoClassPropertyHolder;
            if(prop == null)
                return;

            string selectedText = string.Empty;
            // String properties are used by name. Other properties are wrapped for conversion:
            // property "Area" gives ToString("Area"). The regex in SelectedTextValueChanged maps
            // that text back to the same item.
            if (prop.IsStringProperty)
            {
                selectedText = prop.PropertyName;
            }
            else
            {
                selectedText = string.Format("ToString(\"{0}\")", prop.PropertyName);
            }

            IsStaticText = false;
            SelectedTextValue = selectedText;
            this.ToolTip = null;
        }

        /// <summary>
        /// Clicking the item that is already selected raises no SelectionChanged, so a click on the
        /// last item, Expression, opens the editor here. If the editor is cancelled, the click is
        /// marked handled.
        /// </summary>
        protected override void OnPreviewMouseLeftButtonUp(System.Windows.Input.MouseButtonEventArgs e)
        {
            base.OnPreviewMouseLeftButtonUp(e);

            /// Two possible situations to get the focus to comboBox
            /// (1) Open the combobox - single click on the comboBox - SelectionChanged event is not fired when hit the Expression or StaticText, enforce to fire it
            /// (2) Select the item in dropdown listbox - need to hit the Expression or StaticText item again after the expression editor is closed
            ComboBoxItem selItem = this.ContainerFromElement(e.OriginalSource as System.Windows.DependencyObject) as ComboBoxItem;
            // IndexFromContainer gives the clicked item's position; Count - 1 is the Expression
            // item.
            if (selItem != null && this.ItemContainerGenerator.IndexFromContainer(selItem) == this.Items.Count - 1)
            {
                if (ShowExpressionBuilder() != System.Windows.Forms.DialogResult.OK)
                {
                    e.Handled = true;
                    return;
                }
            }
        }
        #endregion

        #region Properties

        /// Only to be used for notifying the binded properties

        internal bool IsStaticText
        {
            get
            {
                return this._isStaticText;
            }
            set
            {
                this._isStaticText = value;
                FirePropertyChanged("IsStaticText");
            }
        }

        /// <summary>
        /// Raises PropertyChanged only when a handler is attached.
        /// </summary>
        internal void FirePropertyChanged(string property)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(property));
        }

        internal IStyleEditorContext StyleContext
        {
            get { return GetValue(StyleContextProperty) as IStyleEditorContext; }
            set { SetValue(StyleContextProperty, value); }
        }

        /// <summary>
        /// Values containing "|" are wrapped in double quotes before being stored;
        /// SelectedTextValueChanged removes them again before matching. A null value throws at
        /// Contains.
        /// </summary>
        internal string SelectedTextValue
        {
            get
            {
                return GetValue(SelectedTextValueProperty) as string;
            }
            set
            {
                if (value.Contains("|"))
                {
                    SetValue(SelectedTextValueProperty, "\"" + value + "\"");
                }
                else
                {
                    SetValue(SelectedTextValueProperty, value);
                }
            }
        }

        #endregion

        #region Methods
        /// <summary>
        /// Opens the expression editor, seeded with the current SelectedTextValue, and expects a
        /// text result. On OK with non-blank text it stores the text in the Expression item and in
        /// SelectedTextValue. StyleContext must be set before this is called.
        /// </summary>
        private System.Windows.Forms.DialogResult ShowExpressionBuilder()
        {
            using (Autodesk.Gis.UI.ExpressionEditor.ExpressionEditorUI editor = new Autodesk.Gis.UI.ExpressionEditor.ExpressionEditorUI(this.StyleContext.ExpressionEditorContext, this.SelectedTextValue))
            {
            editor.EvaluatorContext.ExpectedResultType = Autodesk.Gis.UI.ExpressionEditor.ExpectedResultType.TEXT;
            if (editor.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // A blank or whitespace-only result counts as Cancel, and the current value is
                // left unchanged.
                if (String.IsNullOrEmpty(editor.ExpressionValue.Trim()))
                    return System.Windows.Forms.DialogResult.Cancel;

                _expr.ExpressionString = editor.ExpressionValue;
                this.SelectedTextValue = _expr.ExpressionString;
                return System.Windows.Forms.DialogResult.OK;
            }
            else
            {
                return System.Windows.Forms.DialogResult.Cancel;
            }
            }
        }
        #endregion

        public event PropertyChangedEventHandler PropertyChanged;
    }

    
    #region Custom Data Templates

    /// <summary>
    /// Chooses the item template by item type: Expression, StaticText, or the string template for
    /// property items. The resource dictionary is loaded from Templates.xaml on each call.
    /// </summary>
    class MarkupTemplateSelector : DataTemplateSelector
    {
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            ResourceDictionary res = new ResourceDictionary();
            res.Source = new Uri("pack://application:,,,/Autodesk.Gis.UI.EnhancedStyleEditor;component/View/Controls/Resources/Templates.xaml");

            if (item is Expression)
                return res["ExpressionTemplate"] as DataTemplate;
            else if (item is StaticText)
                return res["StaticTextTemplate"] as DataTemplate;
            else
                return res["StringTemplate"] as DataTemplate;
        }
    }

    #endregion

    class StaticText
    {
        public StaticText()
        {
        }
    }

    /// <summary>
    /// Item for one class property. It records whether the property is a string, which decides
    /// whether OnSelectionChanged wraps its name in ToString.
    /// </summary>
    class FdoClassPropertyHolder
    {
        string propertyName;
        bool bIsStringProperty;

        public FdoClassPropertyHolder(string propertyName, bool bIsStringProperty)
        {
            this.propertyName = propertyName;
            this.bIsStringProperty = bIsStringProperty;
        }

        /// <summary>
        /// Returning the name is what both display and SelectedTextValueChanged compare against.
        /// </summary>
        public override string ToString()
        {
            return propertyName;
        }

        public string PropertyName
        {
            get
            {
                return this.propertyName;
            }
        }

        public bool IsStringProperty
        {
            get
            {
                return this.bIsStringProperty;
            }
        }
    }
}
