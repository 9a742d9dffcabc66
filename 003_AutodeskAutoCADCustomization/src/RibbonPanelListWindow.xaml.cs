using System.Windows;
using System.Windows.Controls;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Interaction logic for RibbonPanelListWindow.xaml
    /// </summary>
    public partial class RibbonPanelListWindow : System.Windows.Window
    {
    }
}
