/*
 * Implements a WPF dialog that lists ribbon panels as checkable items and returns the user's
 * choice through DialogResult. Four routed commands are bound once per class in the static
 * constructor. Each static handler casts the sender back to the window and calls a private helper:
 * CloseWindow for OK and Cancel, and CheckPanelListItems for check all and uncheck all. Each
 * window creates its own item collection in the constructor and exposes it read-only, so callers
 * fill and inspect that same object rather than replacing it.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;

namespace Autodesk.AutoCAD.Customization
{
    public partial class RibbonPanelListWindow : Window
    {
        /// <summary>
        /// Registered with a null default rather than a collection, because a reference-type
        /// default would be one object shared by every window; the constructor supplies each
        /// instance's own collection.
        /// </summary>
        public static readonly DependencyProperty PanelListItemsProperty = DependencyProperty.Register("PanelListItems", typeof(RibbonPanelListItemCollection), typeof(RibbonPanelListWindow), new FrameworkPropertyMetadata(null, 
            FrameworkPropertyMetadataOptions.AffectsMeasure |
            FrameworkPropertyMetadataOptions.AffectsArrange |
            FrameworkPropertyMetadataOptions.AffectsRender, null));

        public static readonly DependencyProperty TextBlockLabelProperty = DependencyProperty.Register("TextBlockLabel", typeof(string), typeof(RibbonPanelListWindow), new FrameworkPropertyMetadata(null,
            FrameworkPropertyMetadataOptions.AffectsMeasure |
            FrameworkPropertyMetadataOptions.AffectsArrange |
            FrameworkPropertyMetadataOptions.AffectsRender, null));

        /// <summary>
        /// Routed commands owned by this window type; when a control invokes one, execution routes
        /// up to the window, where the class bindings registered in the static constructor handle
        /// it.
        /// </summary>
        public static readonly RoutedCommand OKCommand = new RoutedCommand("OK", typeof(RibbonPanelListWindow));
        public static readonly RoutedCommand CancelCommand = new RoutedCommand("Cancel", typeof(RibbonPanelListWindow));
        public static readonly RoutedCommand CheckAllCommand = new RoutedCommand("CheckAll", typeof(RibbonPanelListWindow));
        public static readonly RoutedCommand UncheckAllCommand = new RoutedCommand("UncheckAll", typeof(RibbonPanelListWindow));
 
        /// <summary>
        /// Class command bindings apply to every instance, so they are registered once here instead
        /// of per window.
        /// </summary>
        static RibbonPanelListWindow()
        {
            CommandManager.RegisterClassCommandBinding(typeof(RibbonPanelListWindow), new CommandBinding(OKCommand, OnOkCommand));
            CommandManager.RegisterClassCommandBinding(typeof(RibbonPanelListWindow), new CommandBinding(CancelCommand, OnCancelCommand));
            CommandManager.RegisterClassCommandBinding(typeof(RibbonPanelListWindow), new CommandBinding(CheckAllCommand, OnCheckAllCommand));
            CommandManager.RegisterClassCommandBinding(typeof(RibbonPanelListWindow), new CommandBinding(UncheckAllCommand, OnUncheckAllCommand));
        }

        public RibbonPanelListWindow()
        {
            // Set before InitializeComponent so that anything initialized from the markup finds an
            // empty collection rather than the null default.
            SetValue(PanelListItemsProperty, new RibbonPanelListItemCollection());
            InitializeComponent();
        }

        public RibbonPanelListItemCollection PanelListItems
        {
            get
            {
                return (RibbonPanelListItemCollection)GetValue(PanelListItemsProperty);
            }
        }


        public string TextBlockLabel
        {
            get
            {
                return (string)GetValue(TextBlockLabelProperty);

            }

            set
            {
                SetValue(TextBlockLabelProperty, value);
            }

        }

        public static RoutedCommand OK
        {
            get
            {
                return OKCommand;
            }
        }

        public static RoutedCommand Cancel
        {
            get
            {
                return CancelCommand;
            }
        }

        public static RoutedCommand CheckAll
        {
            get
            {
                return CheckAllCommand;
            }
        }

        public static RoutedCommand UncheckAll
        {
            get
            {
                return UncheckAllCommand;
            }
        }



        #region Events
        private static void OnOkCommand(object sender, ExecutedRoutedEventArgs args)
        {
            // Class handlers are static, so the window instance is recovered from the sender; a
            // sender of any other type is ignored.
            RibbonPanelListWindow window = sender as RibbonPanelListWindow;
            if (window == null)
                return;

            window.CloseWindow(true);
        }

        private static void OnCancelCommand(object sender, ExecutedRoutedEventArgs args)
        {
            RibbonPanelListWindow window = sender as RibbonPanelListWindow;
            if (window == null)
                return;

            window.CloseWindow(false);
        }

        private static void OnCheckAllCommand(object sender, ExecutedRoutedEventArgs args)
        {
            RibbonPanelListWindow window = sender as RibbonPanelListWindow;
            if (window == null)
                return;

            window.CheckPanelListItems(true);
        }

        private static void OnUncheckAllCommand(object sender, ExecutedRoutedEventArgs args)
        {
            RibbonPanelListWindow window = sender as RibbonPanelListWindow;
            if (window == null)
                return;

            window.CheckPanelListItems(false);
        }

        #endregion

        #region Methods
        /// <summary>
        /// Setting DialogResult is valid only for a window opened with ShowDialog; otherwise WPF
        /// throws InvalidOperationException. The value becomes the return of ShowDialog: true for
        /// OK and false for Cancel.
        /// </summary>
        private void CloseWindow(bool bResult)
        {
            DialogResult = bResult;
            Close();
        }

        private void CheckPanelListItems(bool bCheck)
        {
            // Each item's IsSelected is a dependency property, so bound check boxes update as it
            // changes; an empty collection leaves nothing to do.
            foreach (RibbonPanelListItem item in PanelListItems)
            {
                item.IsSelected = bCheck;
            }
        }
        #endregion
    }
}
