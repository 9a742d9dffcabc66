/*
 * Turns a feature source view model into tooltip text for a one-way WPF binding, building the text
 * from a semicolon-separated binding parameter.
 */
using System;
using System.Windows.Data;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Shared.WPFControls
{
    public class FeatureSourceToolTipConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            FeatureSourceViewModel fsoVM = value as FeatureSourceViewModel;
            if (fsoVM != null)
            {
                string param = parameter as string;
                if (!string.IsNullOrEmpty(param))
                {
                    // The parameter needs at least three ';'-separated parts: the first prefixes
                    // the provider, the second prefixes the file name, and the third follows a
                    // line break.
                    string[] pars = param.Split(';');
                    string tooltip = pars[0] + fsoVM.Provider;

                    string provider = Util.FeatureService.GetProviderName(Util.ResourceService, fsoVM.ResourceId);
                    // The provider name is looked up from the resource, and only SDF or SQLite
                    // sources get their file name added after a ';'.
                    if (provider.Contains(FeatureServiceExtensions.SDFProvider) || provider.Contains(FeatureServiceExtensions.SqliteProvider))
                    {
                        tooltip = tooltip + ";" + pars[1] + " " + Util.FeatureService.GetFileName(Util.ResourceService, fsoVM.ResourceId);
                    }

                    tooltip = tooltip + Environment.NewLine + pars[2];

                    return tooltip;
                }
            }

            // Any other value, or an empty parameter, passes through unchanged.
            return value;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        #endregion
    }
}
