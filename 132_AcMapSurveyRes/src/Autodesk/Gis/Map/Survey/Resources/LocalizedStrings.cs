/*
 * Looks up a named string through the generated resource manager, giving an empty string when the
 * name is empty, the lookup throws, or no entry exists.
 */
using System;

namespace Autodesk.Gis.Map.Survey.Resources
{
    public abstract class LocalizedStrings
    {
        public static string GetString(string name)
        {
            String retString = "";
            if(name.Length == 0) 
            {
                return retString;
            }
            // A thrown lookup is swallowed, so retString keeps its empty value.
            try
            {
                retString = AcMapSurveyRes.Resources.ResourceManager.GetString(name);
            }
            catch
            {
            }
            // ResourceManager.GetString returns null for an unknown name.
            if(retString != null)
            {
                return retString;
            }
            else
            {
                return "";
            }
        }
    }
}
