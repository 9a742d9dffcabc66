using System;
using System.Windows;
using System.Windows.Controls;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// The symbol combo's templates for line and polygon symbols: in the drop-down their previews
    /// are drawn as a stroke across the item rather than as a point; the rest as for any symbol.
    /// </summary>
    class LineOrPolygonSymbolItemTemplateSelector : SymbolItemTemplateSelector
    {
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            ContentPresenter cp = container as ContentPresenter;
            if (!(item is SymbolDefinitionBaseViewModel) || (cp != null && cp.TemplatedParent is ComboBox))
                return base.SelectTemplate(item, container);
            ResourceDictionary templates = new ResourceDictionary();
            templates.Source = new Uri("pack://application:,,,/Autodesk.Gis.UI.EnhancedStyleEditor;component/View/Controls/Resources/Templates.xaml");
            return templates["LineOrPolygonSymbolDefinitionPreviewTemplate"] as DataTemplate;
        }
    }
}
