/*
 * Small WPF message window with the map icon. When loaded it shows the localized message that the
 * current mode is invalid for changing symbology, and its button closes it.
 */
using System.Windows;

using Autodesk.Gis.Map.ToolUtils;

using Autodesk.Gis.Map.Workflow.Resource;
using System.Windows.Controls;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Interaction logic for Window.xaml
    /// </summary>
    public partial class StyleModeMessageWindow : Window
    {
        public StyleModeMessageWindow()
        {
            InitializeComponent();
            Icon = Icons.MapWpfIcon;
        }
        
        public void StyleModeMessageWindow_Loaded(object sender, RoutedEventArgs e)
        {
            mainMessage.Text = LocalizedStrings.GetString("InvalidModeForChangingSymbology");
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }
    }
}
