using System;
using System.Resources;
using System.Reflection;
using System.Globalization;

namespace ObreRel.Data.Vesper {
    /// <summary>
    /// Retrieves localization string from resource.
    /// </summary>
    public static class Localizer {
        /// <summary>
        /// Gets the string value from resource.
        /// </summary>
        /// <param name="name">String name to retrieve.</param>
        /// <returns>The localized string.</returns>
        public static string Get(string name) {
            // Missing names give null from the ResourceManager. The lookup uses the current
            // CurrentUICulture, not the formatting CurrentCulture.
            return Manager.GetString(name, CultureInfo.CurrentUICulture);
        }

        /// <summary>
        /// The resource base name must match the embedded resource's namespace path in this
        /// assembly.
        /// </summary>
        private static readonly ResourceManager Manager = new
         ResourceManager("ObreRel.Data.Vesper.Resources.Global",
                         Assembly.GetExecutingAssembly());
    }
}
