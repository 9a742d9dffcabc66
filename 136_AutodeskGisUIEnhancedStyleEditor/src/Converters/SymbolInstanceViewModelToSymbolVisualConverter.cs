/*
 * Produces the preview element for a SymbolInstanceViewModel and ties it to the owning rule's
 * SelectedInstance. Two bindings on that property drive the element. PreviewVisibilityConverter
 * collapses it when the selection is graphics of another instance, and IsSymbolSelectedConverter
 * marks it selected when the selection is this view model. A VisualConverterParameter can size the
 * element and set text drawing and style preview mode. For an instance with more than one
 * sub-symbol, it can instead swap the single SymbolVisual for a CompoundSymbolListControl that
 * lists the sub-symbols under the same two bindings.
 */
using System;
using System.Globalization;
using System.Windows.Controls;
using System.Windows.Data;
using Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    public class SymbolInstanceViewModelToSymbolVisualConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value is SymbolInstanceViewModel)
            {
                SymbolInstanceViewModel instanceViewModel = value as SymbolInstanceViewModel;
                SymbolVisual visual = new SymbolVisual(instanceViewModel, instanceViewModel.StylePreviewContext);
                // Built before the parameter is read because both return paths, the compound list
                // and the plain visual, attach it to IsSymbolSelectedProperty.
                Binding multiBinding = new Binding();
                multiBinding.Source = instanceViewModel.Rule;
                multiBinding.Path = new System.Windows.PropertyPath("SelectedInstance");
                // The instance itself is the converter parameter, so IsSymbolSelectedConverter
                // compares the rule's SelectedInstance against it.
                multiBinding.ConverterParameter = instanceViewModel;
                
                multiBinding.Converter = new IsSymbolSelectedConverter();
                
                if (parameter != null)
                {
                    VisualConverterParameter visualConverterParameter = parameter as VisualConverterParameter;
                    if (visualConverterParameter != null)
                    {
                        if (visualConverterParameter.Height != null)
                        {
                            visual.Height = (double)visualConverterParameter.Height;
                        }
                        if (visualConverterParameter.Width != null)
                        {
                            visual.Width = (double)visualConverterParameter.Width;
                        }
                        if (visualConverterParameter.ExpandSymbol != null)
                        {
                            // ExpandSymbol alone is not enough: with zero or one sub-symbol
                            // definitions the code falls through and returns the ordinary
                            // SymbolVisual.
                            if (visualConverterParameter.ExpandSymbol == true
                                && instanceViewModel.SubSymbolDefinitions.Count > 1)
                            {
                                CompoundSymbolListControl compoundSymbolListControl = new CompoundSymbolListControl();
                                // The list starts collapsed; its width follows the parameter's
                                // Width, while the parameter's Height is applied only to the
                                // unused visual.
                                compoundSymbolListControl.IsExpanded = false;
                                compoundSymbolListControl.CompoundSymbolInstance = instanceViewModel;
                                compoundSymbolListControl.ItemsSource = instanceViewModel.SubSymbolDefinitions;
                                if (visualConverterParameter.Width != null)
                                {
                                    compoundSymbolListControl.Width = (double)visualConverterParameter.Width;
                                }
                                if (visualConverterParameter.Orientation != null)
                                {
                                    compoundSymbolListControl.Orientation = visualConverterParameter.Orientation;
                                }
                                Binding compoundSymbolBinding = new Binding();
                                
                                compoundSymbolBinding.Source = instanceViewModel.Rule;
                                compoundSymbolBinding.Path = new System.Windows.PropertyPath("SelectedInstance");
                                compoundSymbolBinding.ConverterParameter = instanceViewModel;
                                compoundSymbolBinding.Converter = new PreviewVisibilityConverter();
                                compoundSymbolListControl.SetBinding(ListBox.VisibilityProperty, compoundSymbolBinding);
                                compoundSymbolListControl.SetBinding(SymbolVisual.IsSymbolSelectedProperty, multiBinding);
                                // Returns early, so the DrawText, style preview and label settings
                                // below never reach a compound list.
                                return compoundSymbolListControl;
                            }
                        }
                        if ( visualConverterParameter.DrawText!=null)
                        {
                            visual.IsDrawText = visualConverterParameter.DrawText.Value;
                        }
                        visual.IsStyleSymbolPreview = visualConverterParameter.IsStyleSymbolPreview; 
                        // For labels, the sizes set above are replaced by a fixed 60 wide by 50
                        // high, and style preview mode is turned off, whatever the parameter asked
                        // for.
                        if (instanceViewModel.IsLabel)
                        {
                            visual.Height = 50;
                            visual.Width = 60;
                            visual.IsStyleSymbolPreview = false;
                        }     
                    }
                }
                // These two bindings are attached whether or not a parameter was given, so even an
                // unsized visual hides and highlights with the rule's selection.
                Binding previewBinding = new Binding();
                previewBinding.Source = instanceViewModel.Rule;
                previewBinding.Path = new System.Windows.PropertyPath("SelectedInstance");
                previewBinding.ConverterParameter = instanceViewModel;

                previewBinding.Converter = new PreviewVisibilityConverter();
                visual.SetBinding(SymbolVisual.VisibilityProperty,previewBinding);

                visual.SetBinding(SymbolVisual.IsSymbolSelectedProperty, multiBinding);

                return visual;
            }
            return null;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>
    /// Each property except IsStyleSymbolPreview is optional: a null leaves the matching setting of
    /// the visual untouched. IsStyleSymbolPreview is copied as is and defaults to false.
    /// </summary>
    public class VisualConverterParameter
    {
        public double? Height { get; set; }
        public double? Width { get; set; }
        public bool? DrawText { get; set; }
        public bool? ExpandSymbol { get; set; }

        public System.Windows.Controls.Orientation? Orientation { get; set; }
        private bool _styleSymbolPreview = false;

        public bool IsStyleSymbolPreview
        {
            get { return _styleSymbolPreview; }
            set { _styleSymbolPreview = value; }
        }
    }

    /// <summary>
    /// Chooses Visible or Collapsed for a preview from the rule's SelectedInstance, passed as
    /// value, and the previewed instance, passed as parameter.
    /// </summary>
    public class PreviewVisibilityConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Hiding happens only when the selection is a SymbolGraphicsViewModel; any other
            // selected value, including null or an instance view model, leaves the preview
            // visible.
            if (value is SymbolGraphicsViewModel)
            {
                SymbolGraphicsViewModel symbolGraphicsViewModel = value as SymbolGraphicsViewModel;

                SymbolInstanceViewModel instanceViewModel = parameter as SymbolInstanceViewModel;

                // Graphics that belong to a different SymbolInstance hide this preview: selecting
                // graphics of instance B, for example, collapses the preview of instance A.
                if (symbolGraphicsViewModel.Instance != instanceViewModel.Instance)
                {
                    return System.Windows.Visibility.Collapsed;
                }

                // When the parameter is a sub-symbol view model, the graphics must also have it as
                // their ParentInstance. A sub-symbol of the same instance that does not own the
                // selected graphics is collapsed.
                SubSymbolInstanceViewModel subSymbolInstanceViewModel = parameter as SubSymbolInstanceViewModel;

                if (subSymbolInstanceViewModel != null)
                {
                    if (subSymbolInstanceViewModel != symbolGraphicsViewModel.ParentInstance)
                    {
                        return System.Windows.Visibility.Collapsed;
                    }
                }
            }
            return System.Windows.Visibility.Visible;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }

    /// <summary>
    /// Returns true only when the rule's selected instance equals the previewed instance under ==.
    /// A null selection, or one that is not a SymbolInstanceViewModel such as selected graphics,
    /// gives false.
    /// </summary>
    public class IsSymbolSelectedConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            SymbolInstanceViewModel symbolInstanceViewModelSelected = value as SymbolInstanceViewModel;
            if (symbolInstanceViewModelSelected == null)
            {
                return false;
            }
         
            SymbolInstanceViewModel symbolInstanceViewModelInstance = parameter as SymbolInstanceViewModel;
           
            return (symbolInstanceViewModelSelected == symbolInstanceViewModelInstance);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
