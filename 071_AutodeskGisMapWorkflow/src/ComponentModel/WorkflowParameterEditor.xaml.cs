/*
 * WPF dialog that shows an activity's name and type name and lets the user rename it. OK writes
 * the text box back to the activity's Name.
 */
using System.Windows;
using System.Windows.Input;
using System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public partial class SystemActivityEditor : Window
    {
        private Activity activity;

        public string DisplayName
        {
            set
            {
                this.txtDisplayName.Text = value;
            }
        }

        public SystemActivityEditor(Activity activity)
        {
            // InitializeComponent must run first, since it creates the text boxes filled below.
            this.InitializeComponent();
            this.activity = activity;
            
            this.txtDisplayName.Text = activity.Name;
            this.txtActivityType.Text = activity.GetType().Name;

            this.txtDisplayName.Focus();
        }

        void MapInputEditor_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // DragMove lets the window be dragged while the left button is held.
            this.DragMove();
        }

        void OnOKClicked(object sender, RoutedEventArgs e)
        {
            try
            {
                // Copy across values
                this.activity.Name = this.txtDisplayName.Text;
                // Setting DialogResult closes a window opened with ShowDialog. If the rename or
                // this assignment throws, the window is closed without a result instead.
                this.DialogResult = true;
            }
            catch (System.Exception)
            {
                this.Close();
            }
        }

        void OnCancelClicked(object sender, RoutedEventArgs e)
        {
            try
            {
                this.DialogResult = false;
            }
            catch (System.Exception)
            {
                this.Close();
            }
        }

    }
}
