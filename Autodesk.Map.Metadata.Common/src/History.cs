// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (the values a complex cell's list offers again,
// kept per element name for the session), for its callers in 063 and 123.
using System.Collections.Generic;

namespace Autodesk.Map.Metadata.Common.UI
{
    /// <summary>The labels entered for an element (newest first, at most the capacity given), offered in its list popup.</summary>
    public static class HistoryHelper
    {
        static readonly Dictionary<string, List<string>> _history = new Dictionary<string, List<string>>();

        public static List<string> FindHistory(string elementName)
        {
            List<string> list;
            return _history.TryGetValue(elementName, out list) ? list : null;
        }

        public static void AddToHistory(string elementName, string value, int capacity)
        {
            List<string> list = FindHistory(elementName);
            if (list == null) _history[elementName] = list = new List<string>();
            list.Remove(value);
            list.Insert(0, value);
            if (list.Count > capacity) list.RemoveRange(capacity, list.Count - capacity);
        }

        public static void ChangeHistory(string elementName, string value, int index)
        {
            List<string> list = FindHistory(elementName);
            if (list != null && index >= 0 && index < list.Count) list[index] = value;
        }

        public static void RemoveItemFromHistory(string elementName, int index)
        {
            List<string> list = FindHistory(elementName);
            if (list != null && index >= 0 && index < list.Count) list.RemoveAt(index);
        }
    }
}
