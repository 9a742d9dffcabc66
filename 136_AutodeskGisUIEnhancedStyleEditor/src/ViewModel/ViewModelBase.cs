using System.ComponentModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// Base of the style editor's view models: raises PropertyChanged for the bindings.
    /// </summary>
    public abstract class ViewModelBase : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
                handler(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        /// The identifier of the parameter a symbol definition value refers to ("%NAME%" gives
        /// NAME), or null where the value is no parameter reference.
        /// </summary>
        public static string ParseOverridedParameter(string value)
        {
            if (string.IsNullOrEmpty(value))
                return null;
            string trimmed = value.Trim();
            if (trimmed.Length < 3 || trimmed[0] != '%' || trimmed[trimmed.Length - 1] != '%')
                return null;
            string identifier = trimmed.Substring(1, trimmed.Length - 2);
            return identifier.IndexOf('%') < 0 ? identifier : null;
        }
    }
}
