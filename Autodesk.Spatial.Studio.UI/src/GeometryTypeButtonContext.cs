using System.ComponentModel;
using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Spatial.Studio.UI
{
    /// <summary>
    /// A geometry button of the style tab's geometry panel (point, line or polygon): enabled when the
    /// layer's style has rules for that geometry; the one checked last is the geometry being styled.
    /// </summary>
    public class GeometryTypeButtonContext : INotifyPropertyChanged
    {
        private bool _isChecked;
        private bool _isEnabled;

        public GeometryTypeButtonContext(GeometryContextType type)
        {
            Type = type;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>The geometry of the button checked last.</summary>
        public static GeometryContextType CurrentGeomType { get; private set; }

        public GeometryContextType Type { get; private set; }

        public bool IsChecked
        {
            get { return _isChecked; }
            set
            {
                if (_isChecked == value)
                    return;
                _isChecked = value;
                if (value)
                    CurrentGeomType = Type;
                OnPropertyChanged("IsChecked");
            }
        }

        public bool IsEnabled
        {
            get { return _isEnabled; }
            set
            {
                if (_isEnabled == value)
                    return;
                _isEnabled = value;
                OnPropertyChanged("IsEnabled");
            }
        }

        /// <summary>Neither enabled nor checked, as for a layer not looked at yet.</summary>
        public void Reset()
        {
            IsChecked = false;
            IsEnabled = false;
        }

        private void OnPropertyChanged(string name)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }
    }
}
