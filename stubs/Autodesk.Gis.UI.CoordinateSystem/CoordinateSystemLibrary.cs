// Stand-in for the map add-on's coordinate-system library window (Autodesk.Gis.UI.CoordinateSystem):
// the catalog's systems in a list; OK gives the one picked as the selected definition.
using System.Windows;
using System.Windows.Controls;
using OSGeo.MapGuide;

namespace Autodesk.Gis.UI.CoordinateSystem
{
    /// <summary>Which definitions a library window may assign or edit.</summary>
    public enum DefinitionType { All = 0, System = 1, UserDefined = 2 }

    public class CoordinateSystemLibrary
    {
        public DefinitionType AssignScope { get; set; }

        public static CoordinateSystemLibraryWindow CreateDefaultWindow(CoordinateSystemLibrary library)
        {
            return new CoordinateSystemLibraryWindow(library);
        }
    }

    public class CoordinateSystemLibraryWindow : Window
    {
        private readonly ListBox list = new ListBox { Height = 300, Width = 400 };

        internal CoordinateSystemLibraryWindow(CoordinateSystemLibrary library)
        {
            Library = library;
            Title = "Coordinate System Library";
            SizeToContent = SizeToContent.WidthAndHeight;
            var factory = new MgCoordinateSystemFactory();
            var systems = factory.GetCatalog().GetCoordinateSystemDictionary().GetEnum();
            foreach (MgCoordinateSystem system in systems.Next(int.MaxValue))
                list.Items.Add(system.GetCsCode());
            var ok = new Button { Content = "Assign", IsDefault = true, MinWidth = 75 };
            ok.Click += (s, e) =>
            {
                if (list.SelectedItem == null)
                    return;
                SelectedDefinition = factory.CreateFromCode((string)list.SelectedItem);
                DialogResult = true;
            };
            var panel = new StackPanel { Margin = new Thickness(8) };
            panel.Children.Add(list);
            panel.Children.Add(ok);
            Content = panel;
        }

        public CoordinateSystemLibrary Library { get; private set; }

        /// <summary>The system picked when the window closed with OK, else null.</summary>
        public MgCoordinateSystem SelectedDefinition { get; private set; }
    }
}
