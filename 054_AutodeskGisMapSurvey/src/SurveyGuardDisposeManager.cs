using System.Collections;

namespace Autodesk.Gis.Map.Survey
{
    /// <summary>
    /// Class that guards a ds object's disposes.
    /// </summary>
    internal class SurveyGuardDisposeManager
    {
        /// <summary>
        /// This static table lives for the whole process. It maps a session key to an ArrayList of
        /// objects whose only purpose here is to stay referenced so they are not collected.
        /// </summary>
        static Hashtable guardedObjects = new Hashtable();

        private SurveyGuardDisposeManager()
        {
        }

        /// <summary>
        /// Guard a ds object.
        /// </summary>
        /// <param name="key">the key identify a session.</param>
        /// <param name="value">the object.</param>
        public static void GuardObject(string key, object value)
        {
            // The same object may be added more than once under one key; each call appends a new
            // reference.
            ArrayList list = guardedObjects[key] as ArrayList;
            if (list == null)
            {
                list = new ArrayList();
                // Hashtable is not synchronized for writers, so concurrent guards for a new key
                // can both reach Add, and the second one throws on the duplicate key.
                guardedObjects.Add(key, list);
            }
            list.Add(value);
        }

        /// <summary>
        /// Clear guard for a ds object.
        /// </summary>
        /// <param name="key">the key identify a session.</param>
        public static void ClearGuarded(string key)
        {
            ArrayList list = guardedObjects[key] as ArrayList;
            if (list != null)
            {
                // Clearing releases every object guarded for the session; an unknown key is
                // ignored.
                list.Clear();
                guardedObjects.Remove(key);
            }
        }
    }
}
