using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// The list of a compound symbol's sub symbols inside a symbol list entry. A click on it and a
    /// drag started on it are routed to the symbol list holding the entry (Click, PreviewDrag).
    /// </summary>
    public class CompoundSymbolListControl : ListBox
    {
        public static readonly RoutedEvent PreviewDragEvent = EventManager.RegisterRoutedEvent(
            "PreviewDrag", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(CompoundSymbolListControl));

        public static readonly RoutedEvent ClickEvent = EventManager.RegisterRoutedEvent(
            "Click", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(CompoundSymbolListControl));

        private bool _pressed;
        private Orientation? _orientation;

        /// <summary>The compound symbol whose sub symbols are listed.</summary>
        public Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel.SymbolInstanceViewModel CompoundSymbolInstance { get; set; }

        /// <summary>Whether the sub symbols are shown open in the list entry.</summary>
        public bool IsExpanded { get; set; }

        /// <summary>The direction the sub symbols are laid out in.</summary>
        public Orientation? Orientation
        {
            get { return _orientation; }
            set
            {
                _orientation = value;
                FrameworkElementFactory panel = new FrameworkElementFactory(typeof(StackPanel));
                panel.SetValue(StackPanel.OrientationProperty, value ?? System.Windows.Controls.Orientation.Vertical);
                ItemsPanel = new ItemsPanelTemplate(panel);
            }
        }

        protected override void OnPreviewMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnPreviewMouseLeftButtonDown(e);
            _pressed = true;
            RaiseEvent(new RoutedEventArgs(ClickEvent, this));
        }

        protected override void OnPreviewMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            _pressed = false;
            base.OnPreviewMouseLeftButtonUp(e);
        }

        protected override void OnPreviewMouseMove(MouseEventArgs e)
        {
            base.OnPreviewMouseMove(e);
            if (_pressed && e.LeftButton == MouseButtonState.Pressed)
            {
                _pressed = false;
                RaiseEvent(new PreviewDragEventArgs(PreviewDragEvent, e));
            }
        }
    }

    /// <summary>
    /// A drag started on a compound symbol's list, with the mouse position it started at.
    /// </summary>
    public class PreviewDragEventArgs : RoutedEventArgs
    {
        private MouseEventArgs _mouse;

        public PreviewDragEventArgs(RoutedEvent routedEvent, MouseEventArgs mouse)
            : base(routedEvent, mouse.OriginalSource)
        {
            _mouse = mouse;
        }

        public Point GetPosition(IInputElement relativeTo)
        {
            return _mouse.GetPosition(relativeTo);
        }
    }
}
