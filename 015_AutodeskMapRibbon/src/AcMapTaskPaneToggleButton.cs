/*
 * A ribbon toggle button whose checked state is bound two-way to the shared task pane's
 * visibility, so each follows the other.
 */
using System.Windows;
using System.Windows.Data;
using Autodesk.Windows;
using System.Windows.Controls.Primitives;
using Autodesk.Map.Ribbon.BindingLayer;
using Autodesk.Spatial.Studio.UI;

namespace Autodesk.Map.Ribbon
{
    public class AcMapTaskPaneToggleButton : RibbonToggleButton
    {
        public AcMapTaskPaneToggleButton()
        {
            Binding bind = new Binding();
            bind.Source = this;
            bind.Path = new PropertyPath("IsChecked");
            bind.Mode = BindingMode.TwoWay;
 
            // The button starts checked before the binding is attached, with the button as the
            // binding source and TaskPane.VisibilityProperty as the target.
            IsChecked = true;
            BindingOperations.SetBinding(TaskPane.Instance, TaskPane.VisibilityProperty, bind);
        }
    }
}
