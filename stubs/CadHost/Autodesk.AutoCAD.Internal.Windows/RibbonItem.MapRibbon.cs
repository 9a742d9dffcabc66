// Stand-in for the CAD program's ribbon items, as the map ribbon's workflow combo (015) derives from
// them: copying an item's settings into another, how it shrinks when the ribbon is narrow, and the
// change notice of its properties.
using System.ComponentModel;

namespace Autodesk.Windows
{
    public enum RibbonItemResizeStyles { NoResize = 0, HideText = 1, ResizeWidth = 2, Collapse = 4, Full = 7 }

    public partial class RibbonItem : INotifyPropertyChanged
    {
        public RibbonItemResizeStyles ResizeStyle { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void NotifyPropertyChanged(string propertyName)
        {
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
                handler(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>Takes the source's settings (not its id).</summary>
        public virtual void CopyFrom(RibbonItem source)
        {
            Name = source.Name;
            Text = source.Text;
            Description = source.Description;
            Image = source.Image;
            LargeImage = source.LargeImage;
            Size = source.Size;
            ShowText = source.ShowText;
            IsEnabled = source.IsEnabled;
            AllowInToolBar = source.AllowInToolBar;
            ResizeStyle = source.ResizeStyle;
        }
    }
}
