/*
 * A WPF popup that shows a status message. The write-only ActivityStatus copies its text into the
 * content block, and the OK button closes the popup by clearing IsOpen.
 */
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public partial class MapActivityDesignerStatusPopup : Popup
    {
        /// <summary>
        /// Setting message
        /// </summary>
        public string ActivityStatus
        {
            set
            {
                this.activityStatusContent.Text = value;
            }
        }

        public MapActivityDesignerStatusPopup()
        {
            this.InitializeComponent();            
        }

        private void OnOKClicked(object sender, RoutedEventArgs e)
        {
            this.IsOpen = false;
        }
    }
}
