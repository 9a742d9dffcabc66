/*
 * Process-wide static lookup from key text to shortcut name. reinit clears it and refills it from
 * the active entries of a ShortcutsList.
 */
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
  public class KeyToCommandMap
  {
    private static Hashtable m_map = new Hashtable();

    private static void Clear() { m_map.Clear(); }
    private static void addCommandForKey(string key, string command)
    {
      // A later entry with the same key text overwrites an earlier one.
      m_map[key] = command;
    }

    public static string getCommandForKey(string key)
    {
      // Unknown keys give null rather than throwing.
      if (!m_map.ContainsKey(key))
        return null;
      return (string)m_map[key];
    }

    // reinitialize the KeyToCommandMap using the shortcuts from MainForm!
    public static void reinit(ShortcutsList shortcutsList)
    {
      int count = 0;
      Clear();
      foreach (ShortcutsEntry entry in shortcutsList)
      {
        // Inactive entries are left out, so their keys look unassigned.
        if (entry.Active)
        {
          addCommandForKey(entry.Keys, entry.ShortcutName);
          count++;
        }
      }
    }
  }
}
