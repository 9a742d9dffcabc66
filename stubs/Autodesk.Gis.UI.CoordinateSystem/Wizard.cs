// Stand-in for the map add-on's coordinate-system creation wizards (Autodesk.Gis.UI.CoordinateSystem.Wizard)
// on its wizard framework: one window per kind of definition, with a name and description to fill.
using System.Windows;
using System.Windows.Controls;
using Autodesk.Gis.UI.WizardFramework.Wizard;

namespace Autodesk.Gis.UI.CoordinateSystem.Wizard
{
    public enum CSWizardType { Cs, Datum, Ellipsoid, Geo, GeoPath, Category }

    public static class CSWizardController
    {
        /// <summary>The general wizard, which first asks what kind of definition to create.</summary>
        public static WizardWindow CreateWizardWindow() { return new WizardWindow("New definition"); }

        public static WizardWindow CreateWizardWindow(CSWizardType type) { return new WizardWindow("New " + type + " definition"); }
    }
}

namespace Autodesk.Gis.UI.WizardFramework.Wizard
{
    public class WizardWindow : Window
    {
        public WizardWindow(string title)
        {
            Title = title;
            SizeToContent = SizeToContent.WidthAndHeight;
            var panel = new StackPanel { Margin = new Thickness(8) };
            panel.Children.Add(new Label { Content = "Code:" });
            panel.Children.Add(new TextBox { MinWidth = 300 });
            panel.Children.Add(new Label { Content = "Description:" });
            panel.Children.Add(new TextBox { MinWidth = 300 });
            var finish = new Button { Content = "Finish", IsDefault = true, MinWidth = 75 };
            finish.Click += (s, e) => DialogResult = true;
            panel.Children.Add(finish);
            Content = panel;
        }
    }
}
