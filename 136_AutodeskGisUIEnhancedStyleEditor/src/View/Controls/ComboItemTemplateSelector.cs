using System.Windows;
using System.Windows.Controls;
using Autodesk.Gis.UI.StyleEditor;
using Autodesk.MapGuide.Studio.Internal.Controls;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// this class will select a template for that double field with an expression button, there 
    /// will show two resources files for same double field
    /// </summary>
    internal class ComboItemTemplateSelector : DataTemplateSelector
    {
        /// <summary>
        /// select template for combobox item
        /// </summary>
        /// <param name="item">combobox data context</param>
        /// <param name="container">framework element for this double combobox</param>
        /// <returns>datatemplate to present this item</returns>
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            // The dictionary is loaded again on every call, so each selection gets templates from
            // a new instance rather than a shared one.
            ResourceDictionary resourceDictionary = new ResourceDictionary();
            resourceDictionary.Source = new System.Uri(@"pack://application:,,,/Autodesk.Gis.UI.EnhancedStyleEditor;component/View/Controls/Resources/Templates.xaml");

            FrameworkElement element = container as ContentPresenter;
            if (element != null)
            {
                ComboBox comboBox = (element.TemplatedParent as ComboBox);
                // The expression template is used only when the item is shown inside a combo box's
                // content presenter; anywhere else, even an Expression item gets the plain double
                // template.
                if (comboBox != null && item is Expression)
                {
                    return resourceDictionary["ExpressionIconTemplate"] as DataTemplate;
                }
            }
            // Fallback for every other case, including a null item or a container that is not a
            // ContentPresenter.
            return resourceDictionary["NormalDoubleTemplate"] as DataTemplate;
        }

    }
}
