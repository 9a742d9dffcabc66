using System;
using System.Collections.Generic;
using Microsoft.Win32;

namespace Autodesk.Gis.Map
{
  namespace Command
  {
    /// <summary>
    /// The named values a command keeps between its runs. The native storage is not here, so the
    /// values are kept in managed memory for the session; per-user ones are also written to the
    /// user's registry (HKCU\Software\Quadator\CadHost\MapCommands\&lt;command&gt;) and read back from it.
    /// </summary>
    public partial class Storage
    {
      private static readonly Dictionary<string, Dictionary<string, object>> s_values = new Dictionary<string, Dictionary<string, object>>(StringComparer.OrdinalIgnoreCase);
      private readonly string m_commandName;

      public Storage(string commandName, StorageType type)
      {
        m_commandName = commandName;
        m_type = type;
      }

      private string RegistryKeyName
      {
        get { return @"HKEY_CURRENT_USER\Software\Quadator\CadHost\MapCommands\" + m_commandName; }
      }

      private Dictionary<string, object> Values
      {
        get
        {
          string key = m_type + "/" + m_commandName;
          Dictionary<string, object> values;
          lock (s_values)
            if (!s_values.TryGetValue(key, out values))
              s_values[key] = values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
          return values;
        }
      }

      private void SetValue(string name, object value)
      {
        Values[name] = value;
        if (m_type == StorageType.PerWinUserPersist)
          Registry.SetValue(RegistryKeyName, name, value is bool ? ((bool)value ? 1 : 0) : value is short ? (int)(short)value : value);
      }

      /// <summary>A name never set throws KeyNotFoundException.</summary>
      private object GetValue(string name)
      {
        object value;
        if (Values.TryGetValue(name, out value))
          return value;
        if (m_type == StorageType.PerWinUserPersist && (value = Registry.GetValue(RegistryKeyName, name, null)) != null)
          return value;
        throw new KeyNotFoundException(m_commandName + ": " + name);
      }

      public void Set(string name, bool value) { SetValue(name, value); }
      public void Set(string name, short value) { SetValue(name, value); }
      public void Set(string name, string value) { SetValue(name, value ?? ""); }

      public bool GetBool(string name) { return Convert.ToInt32(GetValue(name)) != 0; }
      public short GetInt(string name) { return Convert.ToInt16(GetValue(name)); }
      public string GetString(string name) { return Convert.ToString(GetValue(name)); }
    }
  }
}
