using System;
using System.Text;
using System.Resources;
using System.Reflection;
using System.Globalization;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// Looks up strings in the Global resources embedded in this assembly.
    /// </summary>
    public static class Localizer
    {
        private readonly static ResourceManager manager =
          new ResourceManager("ObreRel.Civil3D.Export.Resources.Global",
          Assembly.GetExecutingAssembly());

        public static ResourceManager Manager
        {
            get { return manager; }
        }

        /// <summary>
        /// Uses the current UI culture, so results follow the thread's UI language and fall back to
        /// neutral resources; a missing name gives null.
        /// </summary>
        public static String Get(string name)
        {
            return manager.GetString(name, CultureInfo.CurrentUICulture);
        }

    }
}
