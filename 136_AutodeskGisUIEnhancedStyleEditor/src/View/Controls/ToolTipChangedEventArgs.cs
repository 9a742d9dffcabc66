/*
 * Routed event data that carries the new tooltip element for a bubbling ToolTipChanged event;
 * ColorDropDownPopup sets ToolTip to null to ask listeners to clear it.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    using System.Windows;


    public class ToolTipChangedEventArgs : RoutedEventArgs
    {
        public ToolTipChangedEventArgs()
        {
        }

        public ToolTipChangedEventArgs(RoutedEvent routedEvent)
        : base(routedEvent)
        {
        }

        public ToolTipChangedEventArgs(RoutedEvent routedEvent, object source)
        : base(routedEvent, source)
        {
        }

        public FrameworkElement ToolTip { get; set; }
    }
}
