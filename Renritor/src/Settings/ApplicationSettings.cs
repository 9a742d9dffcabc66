using System.Configuration;
using System.Globalization;

namespace Renritor.Settings
{
    /// <summary>Whose value a setting is: the application's, or one that depends on the installation path.</summary>
    public enum Dependency
    {
        Application,
        BasedOnPathDependent,
        User,
        /// <summary>The product's default value, and the value of the application's own qualifier (both read from the same file).</summary>
        Default,
        AppQualifier
    }

    /// <summary>
    /// The product's settings by theme and name, read from the program's configuration file
    /// (appSettings key "Theme.Name"); a missing one gives the caller's default.
    /// </summary>
    public partial class ApplicationSettings
    {
        public string ReadString(string theme, string name, Dependency dependency, string defaultValue)
        {
            string value = ConfigurationManager.AppSettings[theme + "." + name];
            return value ?? defaultValue;
        }

        public double ReadDouble(string theme, string name, Dependency dependency, double defaultValue)
        {
            double value;
            string text = ReadString(theme, name, dependency, null);
            return text != null && double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? value : defaultValue;
        }
    }
}
