using System.Windows;

namespace Autodesk.Spatial.Studio.UI
{
    /// <summary>
    /// The map add-on's task pane as the ribbon sees it: one per session, whose Visibility the ribbon's
    /// task pane button binds to (checked: shown).
    /// </summary>
    public sealed class TaskPane : DependencyObject
    {
        public static readonly DependencyProperty VisibilityProperty =
            DependencyProperty.Register("Visibility", typeof(bool), typeof(TaskPane), new PropertyMetadata(false));

        private static TaskPane _instance;

        private TaskPane()
        {
        }

        public static TaskPane Instance
        {
            get { return _instance ?? (_instance = new TaskPane()); }
        }

        public bool Visibility
        {
            get { return (bool)GetValue(VisibilityProperty); }
            set { SetValue(VisibilityProperty, value); }
        }
    }
}
