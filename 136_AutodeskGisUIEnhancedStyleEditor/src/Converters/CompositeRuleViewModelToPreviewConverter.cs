/*
 * Turns a CompositeRuleViewModel bound value into a CompositeRuleVisual preview of fixed size, 362
 * wide by 68 high, with an integer converter parameter choosing its ShowWhat mode. Any other value
 * yields null, and converting back is not supported.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using Autodesk.Gis.StylePreview;
using Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    public class CompositeRuleViewModelToPreviewConverter: IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value is CompositeRuleViewModel)
            {
                CompositeRuleViewModel compositeRuleViewModel = value as CompositeRuleViewModel;
               
                CompositeRuleVisual visual = new CompositeRuleVisual(compositeRuleViewModel, compositeRuleViewModel.StylePreviewContext);
                int iParameter;
                // The parameter's text, such as "1" from XAML, is parsed and cast to
                // ShowSymbolsFor; text that is not an integer leaves ShowWhat at the visual's own
                // default.
                if (int.TryParse(parameter.ToString(), out iParameter))
                {
                    visual.ShowWhat = (ShowSymbolsFor)iParameter;
                }
                visual.Width = 362;
                visual.Height = 68;
                return visual;
            } 
            return null;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
