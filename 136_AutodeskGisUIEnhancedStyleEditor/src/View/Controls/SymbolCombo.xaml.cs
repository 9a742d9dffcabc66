/*
 * A WPF combo box that lists the symbol definitions a style's symbol instance can use, and swaps
 * the instance's symbol when the user picks another. Setting SymbolInstance rebuilds the list from
 * the standard symbols that match the instance's kind, then adds a trailing Load item (except for
 * annotation symbols), then selects the current symbol by name or appends it. A user selection
 * either opens the symbol picker (Load item) or clones the chosen definition, replaces the
 * instance's symbol, rebuilds its view model and restores the earlier font, size and colour
 * settings. Two flags keep selections made by the code itself from being handled as user changes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.Utility;
using Autodesk.Gis.StylePreview;
using System.Drawing;
using System.Windows.Media;
using System.Windows.Shapes;
using Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// Marker object placed as the last list entry; selecting it runs LoadSymbol instead of a
    /// symbol change, and the template selector draws it with its own template.
    /// </summary>
    class LoadItem
    {
        public LoadItem() { }
    }

    /// <summary>
    /// Interaction logic for SymbolCombo.xaml
    /// </summary>
    public partial class SymbolCombo : ComboBox
    {
        /// <summary>
        /// Held true while OnSymbolInstanceChanged fills the list and sets the selection, so
        /// OnSelectionChanged returns at once and those selections do not replace the instance's
        /// symbol.
        /// </summary>
        protected bool _bInitialize;        // Whether combolist is in process of initializing
        /// <summary>
        /// Set only while the previous selection is put back after a cancelled picker, so that
        /// re-entrant OnSelectionChanged call returns without loading or changing anything.
        /// </summary>
        private bool _bCancelLoad;

        public SymbolCombo()
        {
            InitializeComponent();

            HorizontalAlignment = System.Windows.HorizontalAlignment.Center;

            // The template must be cleared because WPF uses ItemTemplateSelector only when
            // ItemTemplate is null.
            ItemTemplate = null;
            ItemTemplateSelector = new SymbolItemTemplateSelector();
        }

        /// <summary>
        /// Each new value rebuilds the item list and selection through OnSymbolInstanceChanged; the
        /// callback does not run when the same object is assigned again.
        /// </summary>
        public static DependencyProperty SymbolInstanceProperty = DependencyProperty.Register("SymbolInstance", typeof(SymbolInstanceViewModel), typeof(SymbolCombo), new PropertyMetadata(new PropertyChangedCallback(OnSymbolInstanceChanged)));
        public SymbolInstanceViewModel SymbolInstance
        {
            get { return GetValue(SymbolInstanceProperty) as SymbolInstanceViewModel; }
            set { SetValue(SymbolInstanceProperty, value); }
        }

        /**
         *  Add SymbolDefinition entry into Combo List
         **/
        public void AddSymbolDefinition(SymbolDefinitionBaseViewModel symbolDef)
        {
            // Need to keep "Load" at the end of the list
            int itemCount = Items.Count;
            // Keeps the Load item last: with items [A, B, Load], Count is 3 and the new definition
            // is inserted at index 2, giving [A, B, new, Load]. An empty list or one without a
            // trailing Load item just gets the definition appended.
            if (itemCount > 0 && Items[itemCount - 1] is LoadItem)
            {
                Items.Insert(Items.Count - 1, symbolDef);
            }
            else
            {
                Items.Add(symbolDef);
            }
        }

        /// <summary>
        /// Registered with a default of false and no change callback, so setting it does not alter
        /// the items or templates.
        /// </summary>
        public static DependencyProperty IsTextSymbolProperty = DependencyProperty.Register("IsTextSymbol", typeof(bool), typeof(SymbolCombo), new PropertyMetadata(false));
        public bool IsTextSymbol
        {
            get { return (bool)GetValue(IsTextSymbolProperty); }
            set { SetValue(IsTextSymbolProperty, value); }
        }

        /// <summary>
        /// Registered under the name "IsLineOrPolygon", which matches the CLR property; its
        /// callback swaps the item template selector.
        /// </summary>
        public static DependencyProperty IsLineOrPolygonSymbolProperty = DependencyProperty.Register("IsLineOrPolygon", typeof(bool), typeof(SymbolCombo), new PropertyMetadata(false, new PropertyChangedCallback(OnIsLineOrPolygonChanged)));
        public bool IsLineOrPolygon
        {
            get { return (bool)GetValue(IsLineOrPolygonSymbolProperty); }
            set { SetValue(IsLineOrPolygonSymbolProperty, value); }
        }

        /// <summary>
        /// The margin fix runs on every render, because the presenter it edits exists only once the
        /// template has been applied.
        /// </summary>
        protected override void OnRender(DrawingContext drawingContext)
        {
            base.OnRender(drawingContext);

            ChangeContentPresenterMargin(this);
        }

        /// <summary>
        /// Depth-first search of the visual tree. At each level, non-presenter children are
        /// searched recursively in order, and the loop stops at the first ContentPresenter without
        /// descending into it. Margin and height are written only while the height is not yet 20,
        /// so later renders leave the presenter as it is.
        /// </summary>
        private static void ChangeContentPresenterMargin(DependencyObject obj)
        {
            int childCount = VisualTreeHelper.GetChildrenCount(obj);
            for (int i = 0; i < childCount; i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(obj, i);
                ContentPresenter presenter = child as ContentPresenter;

                if (presenter != null)
                {
                    if (!presenter.Height.EqualsValue(20))
                    {
                        presenter.Margin = new Thickness(4, 0, 4, 0);
                        presenter.Height = 20;
                    }

                    break;
                }

                ChangeContentPresenterMargin(child);
            }
        }

        /// <summary>
        /// Only a change to true installs the line/polygon selector; setting the property back to
        /// false keeps whatever selector is in place.
        /// </summary>
        protected static void OnIsLineOrPolygonChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            SymbolCombo symbolCombo = obj as SymbolCombo;
            if (symbolCombo == null)
            {
                return;
            }

            if ((bool)args.NewValue)
            {
                symbolCombo.ItemTemplateSelector = new LineOrPolygonSymbolItemTemplateSelector();
            }
        }

        /// <summary>
        /// Handles user selections: either loads a symbol from the picker, or replaces the
        /// instance's symbol definition with a clone of the selected one and moves the old settings
        /// to the rebuilt view model.
        /// </summary>
        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);

            if (_bInitialize || _bCancelLoad)
            {
                return;
            }

            // When the picker is cancelled, the removed item is reselected with _bCancelLoad
            // raised, so the nested handler call returns at once. On success, LoadSymbol sets
            // SelectedItem itself, which runs this handler again and goes through the change
            // branch for the new symbol.
            if (e.AddedItems[0] is LoadItem)
            {
                if (!LoadSymbol())
                {
                    _bCancelLoad = true;
                    SelectedItem = (e.RemovedItems == null) ? null : e.RemovedItems[0];
                    _bCancelLoad = false;
                }

                e.Handled = true;
            }
            else //Change Symbol
            {
                // View updates stay suppressed from here until ActivateUpdateView is called at the
                // end with the returned count, so the many property writes below are applied as
                // one update.
                int suppressCount = SymbolInstance.SuppressUpdateView();
                // Every setting that should survive the swap is captured now, because the
                // instance's definition is replaced below and the values are written to a new view
                // model.
                string width = SymbolInstance.GeometryWidth;
                bool origIsTextSymbol = SymbolInstance.IsTextSymbol;
                bool origIsTextLabel = SymbolInstance.IsTextLabel;
                bool origIsAnnotationSymbol = SymbolInstance.IsAnnotationSymbol;

                // Preserve Font properties
                string fontHeight = SymbolInstance.FontHeight.ValueWithScaleAndUnit;
                SpecificParameterViewModel fontColor = SymbolInstance.FontColor;
                SpecificParameterViewModel ghostColor = SymbolInstance.GhostColor;
                SpecificParameterViewModel frameFillColor = SymbolInstance.FrameFillColor;
                SpecificParameterViewModel frameLineColor = SymbolInstance.FrameLineColor;
                SpecificParameterViewModel fontName = SymbolInstance.FontName;
                SymbolParameterViewModel fontHeight1 = SymbolInstance.FontHeight;
                SpecificParameterViewModel horizontalAlignment = SymbolInstance.HorizontalAlignment;
                SpecificParameterViewModel verticalAlignment = SymbolInstance.VerticalAlignment;
                SymbolParameterViewModel lineSpacing = SymbolInstance.LineSpacing;
                SpecificParameterViewModel markup = SymbolInstance.Markup;
                string textContent = SymbolInstance.TextContent;

                // Preserve Angle parameters
                SymbolParameterViewModel angleControl = SymbolInstance.AngleControlParameter;
                SymbolParameterViewModel angle = SymbolInstance.AngleParameter;

                // Save image symbol setting
                bool bIsImageSymbol = SymbolInstance.IsImageSymbol;

                // Preserve point symbol line/fill setting
                SpecificParameterViewModel fillColor = SymbolInstance.FillColor;
                SpecificParameterViewModel lineColor = SymbolInstance.LineColor;
                SymbolParameterViewModel lineWeight = SymbolInstance.LineWeight;

                // Preserve markup settings
                bool bIsBold = SymbolInstance.IsBold;
                bool bIsItalic = SymbolInstance.IsItalic;
                bool bIsOverlined = SymbolInstance.IsOverlined;
                bool bIsUnderlined = SymbolInstance.IsUnderlined;

                var changedSymDefViewModel = (SymbolDefinitionBaseViewModel)SelectedItem;
                // The selected list item is cloned, so the LineUsage, parameter and markup edits
                // below change only the copy and not the definition shown in the list.
                SymbolDefinitionBaseViewModel symbolDefViewModel = changedSymDefViewModel.Clone() as SymbolDefinitionBaseViewModel;

                SymbolDefinitionBase symDefBase = symbolDefViewModel.SymbolDefinitionBase;
                // Labels on a rule that is not a point rule get usage added for the rule's
                // geometry context.
                if (SymbolInstance.IsLabel && SymbolInstance.Rule != null && !SymbolInstance.Rule.IsPointRule)
                {
                    DefaultSymbolizations.AddUsageForLabels(symDefBase, SymbolInstance.Rule.GeometryContextType, false);
                }

                SymbolDefinitionBaseViewModel orginSymbolDefinitionViewModel = SymbolInstance.SymbolDefinitionViewModel;

                SimpleSymbolDefinition originSimpleSymbolDef = orginSymbolDefinitionViewModel.SymbolDefinitionBase as SimpleSymbolDefinition;
                SimpleSymbolDefinition changedSimpleSymbolDef = symbolDefViewModel.SymbolDefinitionBase as SimpleSymbolDefinition;

                // A line rule needs a LineUsage on the new simple symbol, so an empty one is
                // created when it is missing.
                if (SymbolInstance.Rule != null && SymbolInstance.Rule.IsLineRule
                    && changedSimpleSymbolDef != null && changedSimpleSymbolDef.LineUsage == null)
                {
                    changedSimpleSymbolDef.LineUsage = new LineUsage();
                }

                // Copy the parameter definition from origin to changed simple symbol definition
                string imageSize = String.Empty;
                // Each original parameter whose identifier is absent from the new symbol is
                // appended to it. Of those added, the identifier of the last Double one is kept in
                // imageSize: with original parameters A (Double) and B (String) and new parameters
                // [B], A is added and imageSize becomes "A".
                if (changedSimpleSymbolDef != null && originSimpleSymbolDef != null
                    && changedSimpleSymbolDef.ParameterDefinition != null 
                    && originSimpleSymbolDef.ParameterDefinition != null)
                {
                    // Copy Image Size parameter from origin to changed symbol
                    foreach (Parameter para in originSimpleSymbolDef.ParameterDefinition.Parameters)
                    {
                        if (changedSimpleSymbolDef.ParameterDefinition.Parameters.Where(p => 
                            p.Identifier == para.Identifier).Count() == 0)
                        {
                            changedSimpleSymbolDef.ParameterDefinition.Parameters.Add(para);

                            if (para.DataType == DataType.Double)
                            {
                                imageSize = para.Identifier;
                            }
                        }
                    }
                }

                string markupStr = string.Empty;
                // For annotation symbols whose first graphic is Text, the old markup is saved for
                // restoring later, and the markup is pointed at the copied Double parameter as
                // "%A%".
                if (origIsAnnotationSymbol)
                {
                    Text markupObj = changedSimpleSymbolDef.Graphics.GraphicBases[0] as Text;
                    if (markupObj != null && !string.IsNullOrEmpty(imageSize))
                    {
                        markupStr = markupObj.Markup;
                        markupObj.Markup = "%" + imageSize + "%";
                    }
                }

                // Update the symbol instance use type
                if (SymbolInstance.Instance != null && SymbolInstance.Instance.UsageContext == UsageContextType.Unspecified)
                {
                    if (SymbolInstance.IsPointSymbol)
                    {
                        SymbolInstance.Instance.UsageContext = UsageContextType.Point;
                    }

                    if (SymbolInstance.IsLineSymbol)
                    {
                        SymbolInstance.Instance.UsageContext = UsageContextType.Line;
                    }

                    if (SymbolInstance.IsAreaSymbol)
                    {
                        SymbolInstance.Instance.UsageContext = UsageContextType.Area;
                    }
                }

                // Replace symbol with new one
                SymbolInstance.SymbolDefinitionViewModel = symbolDefViewModel;

                // Clear useless parameters.
                List<SimpleSymbolDefinition> usedSimpleSymbols = SymbolizationHelper.GetSymbolsUsedByInstance(SymbolInstance.StyleEditorContext.UtilityContext, SymbolInstance.Instance);
                for (int i = 0; i < usedSimpleSymbols.Count; i++)
                {
                    ClearUnusedParameterDefinition(usedSimpleSymbols[i]);
                }

                // Update Parameter overrides
                // Enhanced Symbolization does not support instance with multi symbol directly, so we can clear this parameter overrides firstly
                // If we want to support instance with multi symbol, we need remove the problem override
                SymbolInstance.Instance.ParameterOverrides.Overrides.Clear();
                DefaultSymbolizations.CreateParametersOverrides(SymbolInstance.StyleEditorContext.UtilityContext, SymbolInstance.Instance);    

                // ...a little hack. need to recreate the model so we propagate all the 
                // symbol properties to child elements below
                SymbolInstanceViewModel newModel = null;
                // The composite rule builds a new view model for the changed instance and the old
                // one is marked disposed. Without a composite rule, newModel stays null and none
                // of the settings below are restored.
                if (SymbolInstance.CompositeRuleViewModel != null)
                {
                    newModel = SymbolInstance.CompositeRuleViewModel.ModifySelectedSymbolViewModel (SymbolInstance);
                    SymbolInstance.IsDisposed = true;
                }
                
                if (newModel != null)
                {
                    // Restore font parameters
                    bool bLockTemp = SymbolInstanceViewModel._lockAspect;
                    SymbolInstance.LockAspect = false;
                    // Text-to-text swaps keep the font height, but only when the saved value
                    // parses as a double.
                    if ((origIsTextSymbol || origIsTextLabel || origIsAnnotationSymbol) && (newModel.IsTextLabel || newModel.IsTextSymbol || newModel.IsAnnotationSymbol))
                    {
                        if (fontHeight.IsDouble())
                        {
                            newModel.FontHeight.ValueWithScaleAndUnit = fontHeight;  
                        }
                    }
                    else if (width != null)
                    {
                        // Other swaps keep the original width and scale the height to the new
                        // symbol's proportions: new width 10, new height 5, original width 20
                        // gives height 5 / 10 * 20 = 10 and width 20. Nothing changes if any of
                        // the three values fails to parse.
                        double dbtemp;
                        double dborigin;
                        double dbheight;
                        if (double.TryParse(newModel.GeometryWidth, out dbtemp) && double.TryParse(width, out dborigin) && double.TryParse(newModel.GeometryHeight, out dbheight))
                        {
                            newModel.GeometryHeight = ((dbheight / (dbtemp)) * (dborigin)).ToString();
                            newModel.GeometryWidth = dborigin.ToString();
                        }
                    }
                    newModel.LockAspect = bLockTemp;

                    // Restore font parameters
                    if (origIsTextSymbol || origIsTextLabel)
                    {
                        newModel.FontColor.Value = fontColor.Value;
                        newModel.GhostColor.Value = ghostColor.Value;
                        newModel.FrameFillColor.Value = frameFillColor.Value;
                        newModel.FrameLineColor.Value = frameLineColor.Value;
                        newModel.FontName.Value = fontName.Value;
                        newModel.HorizontalAlignment.Value = horizontalAlignment.Value;
                        newModel.VerticalAlignment.Value = verticalAlignment.Value;
                        newModel.LineSpacing.ValueWithScaleAndUnit = lineSpacing.ValueWithScaleAndUnit;

                        newModel.IsBold = bIsBold;
                        newModel.IsItalic = bIsItalic;
                        newModel.IsOverlined = bIsOverlined;
                        newModel.IsUnderlined = bIsUnderlined;

                        newModel.TextContent = textContent;

                        // Restore angle parameters
                        newModel.AngleControlParameter.Value = angleControl.Value;
                        newModel.AngleParameter.ValueParameter = angle.ValueParameter;

                        // For annotation symbols, the markup saved before it was rewritten is
                        // restored only if one was saved; otherwise the new symbol's markup stays.
                        if (origIsAnnotationSymbol)
                        {
                            if (!string.IsNullOrEmpty(markupStr))
                            {
                                newModel.Markup.Value = markupStr;
                            }
                        }
                        else
                        {
                            newModel.Markup.Value = markup.Value;
                        }
                    }
                    else if (!bIsImageSymbol && !origIsTextLabel)
                    {
                        if(!fillColor.IsEmptyValue)
                        {
                            newModel.FillColor.Value = fillColor.Value;
                        }

                        if(!lineColor.IsEmptyValue)
                        {
                            newModel.LineColor.Value = lineColor.Value;
                        }
                          
                        newModel.LineWeight.ValueWithScaleAndUnit = lineWeight.ValueWithScaleAndUnit;
                    }

                    // Switching from a non-text symbol to a text symbol or label with fewer than
                    // two sub-symbols resets both scales to "1".
                    if (origIsTextSymbol == false && origIsTextLabel == false && newModel.SubSymbolDefinitions.Count < 2)
                    {
                        if (newModel.IsTextSymbol || newModel.IsTextLabel)
                        {
                            // Reset text size when change to different symbol.
                            newModel.Instance.ScaleX = "1";
                            newModel.Instance.ScaleY = "1";
                        }
                    }
                }

                SymbolInstance.ActivateUpdateView(suppressCount);
            }
        }

        /// <summary>
        /// The symbol is serialised once, before any removal. Each parameter whose "%Identifier%"
        /// token is absent from that XML is removed. After RemoveAt, the index and count are both
        /// decreased so the next parameter is not skipped: with [A, B, C] and B unused, B is
        /// removed at i = 1 and C is checked next at i = 1.
        /// </summary>
        private void ClearUnusedParameterDefinition(SimpleSymbolDefinition simpleSymbolDefinition)
        {
            // A missing symbol, parameter definition or parameter list leaves nothing to clean.
            if (simpleSymbolDefinition == null || (simpleSymbolDefinition.ParameterDefinition == null)
                 || simpleSymbolDefinition.ParameterDefinition.Parameters == null)
            {
                return;
            }

            string symbolXmlString = simpleSymbolDefinition.ToXml();
            int parameterCount = simpleSymbolDefinition.ParameterDefinition.Parameters.Count;
            for (int i = 0; i < parameterCount; i++)
            {
                Parameter parameter = simpleSymbolDefinition.ParameterDefinition.Parameters[i];
                string paraStr = "%" + parameter.Identifier + "%";

                if (symbolXmlString.IndexOf(paraStr) < 0)
                {
                    simpleSymbolDefinition.ParameterDefinition.Parameters.RemoveAt(i);
                    i--;
                    parameterCount--;
                }
            }
        }

        /**
         *  Load symbol from Symbol Picker.
         **/
        private bool LoadSymbol()
        {
            // Picks the picker's geometry filter from the instance flags in order. Labels count as
            // point, and unspecified is used when no flag is set.
            GeometryContextType type = GeometryContextType.Unspecified;
            if (SymbolInstance.IsLabel)
            {
                type = GeometryContextType.Point;
            }
            else if (SymbolInstance.IsPointSymbol)
            {
                type = GeometryContextType.Point;
            }
            else if (SymbolInstance.IsLineSymbol)
            {
                type = GeometryContextType.LineString;
            }
            else if (SymbolInstance.IsAreaSymbol)
            {
                type = GeometryContextType.Polygon;
            }

            // The picker is disposed when this block ends, whether the dialog was accepted or not.
            using (SymbolPicker symPicker = new SymbolPicker())
            {
            symPicker.SetContents(SymbolInstance.StyleEditorContext, type, SymbolInstance.IsLabel);

            // When the instance already has a resource id, the picker opens on that resource.
            if (SymbolInstance.Instance.ResourceId != "")
            {
                symPicker.ResourceName = SymbolInstance.Instance.ResourceId;
            }

            // Returns true only when the dialog ends with OK. The new view model is inserted
            // before the Load item and selected; a cancel returns false so the caller can reselect
            // the previous item.
            if (System.Windows.Forms.DialogResult.OK == symPicker.ShowDialog())
            {
                SymbolDefinitionBase symDefBase = SymbolizationHelper.GetSymbolFromResourceId(SymbolInstance.StyleEditorContext.UtilityContext, symPicker.ResourceName);
                SymbolDefinitionBaseViewModel symViewModel;
                // Adding as a reference builds the view model from the resource name. Otherwise it
                // is built from the definition fetched from that resource.
                if (symPicker.AddAsReference)
                {
                    symViewModel = SymbolDefinitionViewModelFactory.CreateViewModel(symPicker.ResourceName, SymbolInstance.StyleEditorContext);
                }
                else
                {
                    symViewModel = SymbolDefinitionViewModelFactory.CreateViewModel(symDefBase, SymbolInstance.StyleEditorContext);
                }

                AddSymbolDefinition(symViewModel);
                SelectedItem = symViewModel;
                return true;
            }

            return false;
            }
        }

        /// <summary>
        /// Fills the list for the instance's kind, checked in this order: annotation, label, point,
        /// line, area. Each branch returns, so only one kind's symbols are listed. A null instance
        /// leaves the list empty.
        /// </summary>
        protected void UpdateItems()
        {
            Items.Clear();

            if (SymbolInstance == null)
            {
                return;
            }

            // Add two default symbols for annotation symbol.
            if (SymbolInstance.IsAnnotationSymbol)
            {
                // Annotation symbols get only the last two standard point symbols, last first.
                // With two or fewer standard point symbols, nothing is added.
                var count = StandardSymbols.PointSymbols.Count;
                
                // Neet at least 3 existing symbols in "standard symbol library"
                if(count > 2)
                {
                     SimpleSymbolDefinition simpleSymbol1 = (StandardSymbols.PointSymbols[count - 1] as SimpleSymbolDefinition).Clone() as SimpleSymbolDefinition;
                     SymbolDefinitionBaseViewModel symViewModel1 = SymbolDefinitionViewModelFactory.CreateViewModel(simpleSymbol1, SymbolInstance.StyleEditorContext);
                     Items.Add(symViewModel1);

                     SimpleSymbolDefinition simpleSymbol2 = (StandardSymbols.PointSymbols[count - 2] as SimpleSymbolDefinition).Clone() as SimpleSymbolDefinition;
                     SymbolDefinitionBaseViewModel symViewModel2 = SymbolDefinitionViewModelFactory.CreateViewModel(simpleSymbol2, SymbolInstance.StyleEditorContext);
                     Items.Add(symViewModel2);
                }

                return;
            }

            // Add two default symbols for label.
            if (SymbolInstance.IsLabel)
            {
                // Labels get the last two standard point symbols first, then the rest in their
                // original order: with five symbols the indexes are 4, 3, 0, 1, 2. With two or
                // fewer, nothing is added.
                var count = StandardSymbols.PointSymbols.Count;
                if(count > 2)
                {
                     SimpleSymbolDefinition simpleSymbol1 = (StandardSymbols.PointSymbols[count - 1] as SimpleSymbolDefinition).Clone() as SimpleSymbolDefinition;
                     SymbolDefinitionBaseViewModel symViewModel1 = SymbolDefinitionViewModelFactory.CreateViewModel(simpleSymbol1, SymbolInstance.StyleEditorContext);
                     Items.Add(symViewModel1);

                     SimpleSymbolDefinition simpleSymbol2 = (StandardSymbols.PointSymbols[count-2] as SimpleSymbolDefinition).Clone() as SimpleSymbolDefinition;
                     SymbolDefinitionBaseViewModel symViewModel2 = SymbolDefinitionViewModelFactory.CreateViewModel(simpleSymbol2, SymbolInstance.StyleEditorContext);
                     Items.Add(symViewModel2);

                     for (int i = 0; i < (count - 2); i++)
                     {
                          SimpleSymbolDefinition simpleSymbol = (StandardSymbols.PointSymbols[i] as SimpleSymbolDefinition).Clone() as SimpleSymbolDefinition;
                          SymbolDefinitionBaseViewModel symViewModel = SymbolDefinitionViewModelFactory.CreateViewModel(simpleSymbol, SymbolInstance.StyleEditorContext);
                          Items.Add(symViewModel);
                     }
                }

                return;
            }

            if (SymbolInstance.IsPointSymbol)
            {
                // Point symbols are cloned before wrapping. Line and area symbols below are
                // wrapped without cloning, so their view models refer to the shared standard
                // definitions.
                foreach (SymbolDefinitionBase symDefBase in StandardSymbols.PointSymbols)
                {
                    SimpleSymbolDefinition clonedSymbol = symDefBase.Clone() as SimpleSymbolDefinition;
                    SymbolDefinitionBaseViewModel symViewModel = SymbolDefinitionViewModelFactory.CreateViewModel(clonedSymbol, SymbolInstance.StyleEditorContext);
                    Items.Add(symViewModel);
                }
                return;
            }

            if (SymbolInstance.IsLineSymbol)
            {
                foreach (SymbolDefinitionBase symDefBase in StandardSymbols.LineSymbols)
                {
                    SymbolDefinitionBaseViewModel symViewModel = SymbolDefinitionViewModelFactory.CreateViewModel(symDefBase, SymbolInstance.StyleEditorContext);
                    Items.Add(symViewModel);
                }
                return;
            }

            if (SymbolInstance.IsAreaSymbol)
            {
                foreach (SymbolDefinitionBase symDefBase in StandardSymbols.AreaSymbols)
                {
                    SymbolDefinitionBaseViewModel symViewModel = SymbolDefinitionViewModelFactory.CreateViewModel(symDefBase, SymbolInstance.StyleEditorContext);
                    Items.Add(symViewModel);
                }
                return;
            }
        }

        /// <summary>
        /// Rebuilds the list and selection each time the bound instance changes. Sub-symbol
        /// instances and symbol graphics disable the combo and return before the list is rebuilt,
        /// so it keeps its earlier items.
        /// </summary>
        protected static void OnSymbolInstanceChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            SymbolCombo symbolCombo = obj as SymbolCombo; 
            if (symbolCombo == null)
            {
                return;
            }

            // Disable symbol change for SubSymbolInstanceViewModel temporarily.
            if ((symbolCombo.SymbolInstance != null) &&
                ((symbolCombo.SymbolInstance is SubSymbolInstanceViewModel) || (symbolCombo.SymbolInstance is SymbolGraphicsViewModel)))
            {
                symbolCombo.IsEnabled = false;
                return;
            }
            else
            {
                symbolCombo.IsEnabled = true;
            }

            // The flag stays raised through the rebuild so that the selection writes below are not
            // handled as user symbol changes.
            symbolCombo._bInitialize = true;
            symbolCombo.UpdateItems();

            // Add 'Load...' item

            if (symbolCombo.SymbolInstance != null && !symbolCombo.SymbolInstance.IsAnnotationSymbol)
            {
                symbolCombo.Items.Add(new LoadItem());
            }

            // Select Current Symbol
            if (symbolCombo.SymbolInstance != null)
            {
                SymbolDefinitionBaseViewModel symInstSymbolDef = symbolCombo.SymbolInstance.SymbolDefinitionViewModel;

                // The current definition is matched against list items by Name, so the list entry
                // for a standard symbol is selected even though it is a different object.
                if (symbolCombo.SelectedItem == null || !symbolCombo.SelectedItem.Equals(symInstSymbolDef))
                {
                    int count = symbolCombo.Items.Count;
                    for (int i = 0; i < count; i++)
                    {
                        SymbolDefinitionBaseViewModel symbol = symbolCombo.Items[i] as SymbolDefinitionBaseViewModel;
                        if (symbol != null && symbol.Name == symInstSymbolDef.Name)
                        {
                            symbolCombo.SelectedItem = symbol;
                            // The flag is lowered before this early return because the reset at
                            // the end of the method is skipped.
                            symbolCombo._bInitialize = false;
                            return;
                        }
                    }

                    // As annotation symbol's symbol definitons will not appears in standard symbol library, we set comboboxitem to the first symbol.
                    if (symbolCombo.SymbolInstance.IsAnnotationSymbol)
                    {
                        // An annotation symbol whose name matched no item falls back to the first
                        // list entry.
                        symbolCombo.SelectedItem = symbolCombo.Items[0];
                    }
                    // Add User Symbol
                    else
                    {
                        // Any other unmatched definition is added before the Load item and
                        // selected, so user symbols show up in the list.
                        symbolCombo.AddSymbolDefinition(symInstSymbolDef);
                        symbolCombo.SelectedItem = symInstSymbolDef;
                    }
                }
            }

            symbolCombo._bInitialize = false;
        }
    }

    /// <summary>
    /// Chooses item templates from a resource dictionary that is loaded from the component's
    /// Templates.xaml on every call. Symbol view models shown by the presenter inside the
    /// ComboBox's own template (the selection box) use the title preview template, and those in the
    /// drop-down list use the point preview template. Load items use their own template, and any
    /// other item gets null.
    /// </summary>
    class SymbolItemTemplateSelector : DataTemplateSelector
    {
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            ResourceDictionary templates = new ResourceDictionary();
            templates.Source = new Uri("pack://application:,,,/Autodesk.Gis.UI.EnhancedStyleEditor;component/View/Controls/Resources/Templates.xaml");

            if (item is SymbolDefinitionBaseViewModel)
            {
                ContentPresenter cp = container as ContentPresenter;
                if (cp != null && cp.TemplatedParent is ComboBox)
                {
                    return templates["TitleSymbolDefinitionPreviewTemplate"] as DataTemplate;
                }
                return templates["PointSymbolDefinitionPreviewTemplate"] as DataTemplate;
            }
            else if (item is LoadItem)
            {
                return templates["LoadItemTemplate"] as DataTemplate;
            }
            return null;
        }
    }
}
