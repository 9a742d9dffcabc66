// Stand-in for the CAD program's ribbon content services (Autodesk.AutoCAD.Internal.Windows):
// the ribbon controls it builds from the loaded customization, the quick access toolbar of the
// zero-document state, the contextual-tab rules, and the QAT's default items.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Internal.Windows
{
    public static class RibbonContent
    {
        private static readonly Dictionary<string, RibbonItem> controls = new Dictionary<string, RibbonItem>();

        /// <summary>The ribbon control the program built under an id, or null.</summary>
        public static RibbonItem GetRibbonControl(string id)
        {
            RibbonItem item;
            return id != null && controls.TryGetValue(id, out item) ? item : null;
        }

        public static ICollection<RibbonItem> GetAllRibbonControls() { return controls.Values.ToList(); }

        /// <summary>The quick access toolbar shown when no drawing is open.</summary>
        public static Collection<RibbonItem> NonZeroDocQAT { get; } = new Collection<RibbonItem>();

        public static RibbonItem GetNonZeroDocumentQATControl(string id) { return NonZeroDocQAT.FirstOrDefault(i => i.Id == id); }

        /// <summary>Ribbon buttons for menu macros being dragged onto the ribbon: each takes the macro's name.</summary>
        public static RibbonItemCollection CreateRibbonCommandButtons(System.Collections.IEnumerable macros)
        {
            RibbonItemCollection items = new RibbonItemCollection();
            foreach (object macro in macros)
                items.Add(new RibbonButton { Id = macro.ToString(), Text = macro.ToString() });
            return items;
        }

        /// <summary>The evaluator of the contextual tabs' rules; the stand-in ribbon has none.</summary>
        public static Ribbon.RuleEvaluator ContextualTabEvaluator { get; set; }
    }

    public static class QuickAccessToolbarService
    {
        /// <summary>The program's own quick access toolbar items (new, open, save, plot, undo, redo).</summary>
        private static readonly string[] defaults = { "ID_QNew", "ID_Open", "ID_Save", "ID_Plot", "ID_U", "ID_Redo" };

        public static bool IsDefaultItem(string id) { return defaults.Contains(id); }
    }
}

namespace Autodesk.AutoCAD.Ribbon
{
    /// <summary>A contextual-tab rule and the evaluator holding them.</summary>
    public class Rule
    {
        public string Uid { get; set; }
        public string DisplayName { get; set; }
    }

    public class RuleEvaluator
    {
        public Collection<Rule> Rules { get; } = new Collection<Rule>();
    }

    /// <summary>The program's ribbon items bound to its own data and commands.</summary>
    public class RibbonDataBoundDropDown : Autodesk.Windows.RibbonItem { }

    public class RibbonCommandButton : Autodesk.Windows.RibbonButton
    {
        public string CommandParameter { get; set; }
    }
}

namespace Autodesk.Windows
{
    /// <summary>The ribbon's items: a button, toggle, split button, gallery, and their collection.</summary>
    public partial class RibbonItem
    {
        public string Id { get; set; }
        public string Name { get; set; }
        public string Text { get; set; }
        public bool AllowInToolBar { get; set; } = true;
        public string Description { get; set; }
        public object Image { get; set; }
        public object LargeImage { get; set; }
        public RibbonItemSize Size { get; set; }
        public bool ShowText { get; set; }
        public bool IsEnabled { get; set; } = true;
    }

    public class RibbonItemCollection : Collection<RibbonItem> { }

    public class RibbonButton : RibbonItem { }

    public partial class RibbonToggleButton : RibbonButton { }

    public class RibbonSplitButton : RibbonButton
    {
        public RibbonItemCollection Items { get; } = new RibbonItemCollection();

#pragma warning disable 67 // The console host has no ribbon on screen whose drop-down a user opens.
        public event System.EventHandler DropDownOpened;
#pragma warning restore 67
    }

    public class RibbonGallery : RibbonItem
    {
        public GalleryDisplayMode DisplayMode { get; set; }
    }
}
