// A class that contains localized strings used by the import utility.
// Internally the strings are stored in the project's resource file.
//
// This class makes retrieving the strings easier. For example:
//
//   string s = LocalizedStrings.GetString("FD_WARN");
//
// Would retrieve the localized resource with the lookup ID "FD_WARN".

using System;
using System.Text;
using System.Resources;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
    internal abstract class LocalizedStrings
    {
        /// <summary>
        /// Never returns null: an empty name, a missing resource key or a lookup error all give an
        /// empty string. A null name throws when Length is read.
        /// </summary>
        public static string GetString(string name)
        {
            String val = "";

            //Check if empty string is passed
            if(name.Length == 0)
                return val;

            try
            {
                //Load the resource
                val = Autodesk.Gis.Map.AsciiImport.Properties.Resources.ResourceManager.GetString(name);
            }
            catch { }

            if(val != null)
                return val;

            return "";
        }

    }
}
