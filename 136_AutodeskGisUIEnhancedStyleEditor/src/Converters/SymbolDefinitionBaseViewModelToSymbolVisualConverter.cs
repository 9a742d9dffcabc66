/*
 * Builds a SymbolVisual preview from a SymbolDefinitionBaseViewModel. The definition is wrapped in
 * a new SymbolInstance, either inline as a simple or compound definition or, for any other kind,
 * by its resource reference. That instance is then wrapped in a SymbolInstanceViewModel, which
 * supplies the preview context. A SymbolComboConverterParameter passed as the converter parameter
 * sets size, text drawing and scaling, and its defaults apply when none is given.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    public class SymbolDefinitionBaseViewModelToSymbolVisualConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value is SymbolDefinitionBaseViewModel)
            {
                SymbolDefinitionBaseViewModel viewModel = value as SymbolDefinitionBaseViewModel;

                SymbolInstance instance = new SymbolInstance();

                // Only one of the three instance sources is set: a simple definition is checked
                // before a compound one, and the reference is the fallback, which is also taken
                // when SymbolDefinitionBase is null.
                if (viewModel.SymbolDefinitionBase is SimpleSymbolDefinition)
                {
                    instance.SimpleSymbolDefinition = viewModel.SymbolDefinitionBase as SimpleSymbolDefinition;
                }
                else if (viewModel.SymbolDefinitionBase is CompoundSymbolDefinition)
                {
                    instance.CompoundSymbolDefinition = viewModel.SymbolDefinitionBase as CompoundSymbolDefinition;
                }
                else
                {
                    instance.ResourceId = viewModel.SymbolDefinitionReference;
                }

                SymbolInstanceViewModel instanceViewModel = new SymbolInstanceViewModel(instance, viewModel.StyleEditorContext);

                SymbolVisual visual = new SymbolVisual(instanceViewModel, instanceViewModel.StylePreviewContext);

                SymbolComboConverterParameter converterParameter = parameter as SymbolComboConverterParameter;

                // A missing or differently typed parameter falls back to a fresh instance, giving
                // a preview 48 wide by 20 high that draws text and does not scale to fit.
                if (converterParameter == null)
                {
                    converterParameter = new SymbolComboConverterParameter();
                }
                visual.Height = converterParameter.PreviewHeight;
                visual.Width = converterParameter.PreviewWidth;

                visual.IsDrawText = converterParameter.IsDrawText;
                visual.ScaleToFit = converterParameter.ScaleToFit;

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
    /// Settings read by SymbolDefinitionBaseViewModelToSymbolVisualConverter from its converter
    /// parameter; any property left unset keeps the default from the fields below.
    /// </summary>
    public class SymbolComboConverterParameter
    {
        private double _previewHeight = 20;
        private double _previewWidth = 48;
        private bool _isDrawText = true;

        private bool _scaleToFit = false;

        public double PreviewHeight
        {
            get { return _previewHeight; }
            set { _previewHeight = value; }
        }

        public double PreviewWidth
        {
            get { return _previewWidth; }
            set { _previewWidth = value; }
        }

        public bool IsDrawText
        {
            get { return _isDrawText; }
            set { _isDrawText = value; }
        }

        public bool ScaleToFit
        {
            get { return _scaleToFit; }
            set { _scaleToFit = value; }
        }
    }
}
