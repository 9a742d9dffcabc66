// Stand-in for the CAD program's ribbon toggle button, as the map ribbon's task-pane button (015) binds
// its checked state: IsChecked, with the change notice a two-way binding follows.
namespace Autodesk.Windows
{
    public partial class RibbonToggleButton
    {
        private bool isChecked;

        public bool IsChecked
        {
            get { return isChecked; }
            set
            {
                if (isChecked == value)
                    return;
                isChecked = value;
                NotifyPropertyChanged("IsChecked");
            }
        }
    }
}
