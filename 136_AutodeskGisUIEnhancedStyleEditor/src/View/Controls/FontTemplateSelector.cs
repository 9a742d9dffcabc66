/*
 * Chooses how a font item is drawn. A ContentPresenter whose templated parent is a ComboBox gets
 * PlainFontTemplate; every other container, such as a drop-down item, gets FontTemplate.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    using System;
    using System.Windows;
    using System.Windows.Controls;


    internal class FontTemplateSelector : DataTemplateSelector
    {
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            // A new dictionary is loaded from the pack URI on every call. Both keys must exist
            // there, or the method returns null.
            ResourceDictionary res = new ResourceDictionary();
            // *** Links the file containing your templates
            res.Source = new Uri("pack://application:,,,/Autodesk.Gis.UI.EnhancedStyleEditor;component/View/Controls/Resources/Templates.xaml");

            // *** Check if the container is in the header of the combobox:
            ContentPresenter contentPres = container as ContentPresenter;
            if (contentPres != null)
            {
                ComboBox combo = contentPres.TemplatedParent as ComboBox;
                if (combo != null)
                {
                    return res["PlainFontTemplate"] as DataTemplate;
                }
            }

            return res["FontTemplate"] as DataTemplate;
        }
    }
}
