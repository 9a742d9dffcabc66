/*
 * Persists the public instance properties of an object as strings under a dialog subkey of the
 * current user's active AutoCAD profile in the registry. The constructor finds the profile,
 * records whether the subkey already existed, and keeps that key open until Dispose. WriteProperty
 * and ReadProperty convert values to and from invariant-culture strings with TypeDescriptor. Store
 * and Load apply those two calls to each public instance property by name.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using Autodesk.AutoCAD.DatabaseServices;
using Microsoft.Win32;
using System.Security.Permissions;
using System.Security.Principal;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// Summary description for Preferences.
  /// </summary>
  internal class Preferences : IDisposable
  {
    private RegistryKey keyPref_;
    private bool newlyCreated_;

    public bool NewlyCreatedEntry
    {
      get
      {
        return newlyCreated_;
      }
    }

    public Preferences(string subKey)
    {
      string regPath;
      if (HostApplicationServices.Current == null)
      {
        // Fixed fallback registry root used when no host application services are available.
        regPath = "Software\\Autodesk\\AutoCAD\\R18.1\\QUADATOR-606348324:24242424";
      }
      else
      {
        regPath = HostApplicationServices.Current.RegistryProductRootKey;
      }      
      using (RegistryKey keyAc = Registry.CurrentUser.OpenSubKey(regPath + "\\Profiles", true))
      {
        // The unnamed default value of the Profiles key holds the active profile's name, which
        // becomes part of the path.
        string profileStr = (string)keyAc.GetValue(null);

        using (RegistryKey keyD = keyAc.OpenSubKey(profileStr + "\\Dialogs\\" + subKey))
        {
          // The key is opened only to test whether it exists. NewlyCreatedEntry is true when it
          // was missing before construction.
          newlyCreated_ = (keyD == null);
        }

        // CreateSubKey opens the key if it exists or creates it, writable either way. It stays
        // open for the life of the instance.
        keyPref_ = keyAc.CreateSubKey(profileStr + "\\Dialogs\\" + subKey);
      }
    }

    public void WriteProperty(string subKey, string name, object value)
    {
      RegistryKey key = keyPref_;
      try
      {
        if (subKey != null)
        {
          key = keyPref_.CreateSubKey(subKey);
        }
        // Converting with the invariant culture keeps stored text locale-neutral, so a double 1.5
        // is written as "1.5" on every system.
        key.SetValue(name, TypeDescriptor.GetConverter(value.GetType()).ConvertToInvariantString(value));
      }
      finally
      {
        // Only a nested key opened here is closed. The shared keyPref_ stays open.
        if (key != keyPref_)
        {
          key.Close();
        }
      }
    }

    public object ReadProperty(string subKey, string name, object curVal)
    {
      RegistryKey key = keyPref_;
      try
      {
        if (subKey != null)
        {
          // OpenSubKey returns null for a missing subkey, and the caller's current value is then
          // returned.
          key = keyPref_.OpenSubKey(subKey);
        }
        object val = null;
        if (key != null)
        {
          val = key.GetValue(name, curVal);
        }
        // Registry values that are not strings, such as a DWORD, are treated as absent.
        string valStr = val as string;
        if (valStr == null)
        {
          return curVal;
        }

        // The converter comes from the runtime type of the current value, so the stored text is
        // parsed back into that same type.
        return TypeDescriptor.GetConverter(curVal.GetType()).ConvertFromInvariantString(valStr);
      }
      finally
      {
        if (key != null && key != keyPref_)
        {
          key.Close();
        }
      }
    }

    public void Store(object o)
    {
      PropertyInfo[] pi = o.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public);
      foreach (PropertyInfo pit in pi)
      {
        object value = pit.GetValue(o, null);
        if (value != null)
        {
          WriteProperty(null, pit.Name, value);
        }
      }
    }

    public void Load(object o)
    {
      PropertyInfo[] pi = o.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public);

      foreach (PropertyInfo pit in pi)
      {
        // Starts empty; it is replaced by the current value on the next line.
        object curVal = null;
        curVal = pit.GetValue(o, null);
        // The property's present value serves as the default when nothing is stored and also
        // decides the conversion type.
        curVal = ReadProperty(null, pit.Name, curVal);
        pit.SetValue(o, curVal, null);
      }
    }

    public void Dispose()
    {
      if (keyPref_ != null)
      {
        keyPref_.Close();
      }
    }
  }
}
