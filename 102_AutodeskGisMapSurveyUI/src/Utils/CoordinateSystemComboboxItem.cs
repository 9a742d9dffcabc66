/*
 * Combo box entry pairing a coordinate system name with its source type; ToString supplies the
 * displayed text.
 */
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  internal class CoordinateSystemComboboxItem
  {
    private string name;
    private CoordinateSystemType type;

    public CoordinateSystemComboboxItem(string name, CoordinateSystemType type)
    {
      this.name = name;
      this.type = type;
    }

    public string Name
    {
      get { return name; }
      set { name = value; }
    }

    /// <summary>
    /// Inserts the name into a localized format string chosen by type (DWG, last used or data
    /// store); any other type displays an empty string, though Name still holds the value.
    /// </summary>
    public override string ToString()
    {
      string str;

      switch (type)
      {
        case CoordinateSystemType.DWG:
          str = string.Format(LocalizedStrings.GetString("txtCSDwg"), name);
          break;
        case CoordinateSystemType.LastUsed:
          str = string.Format(LocalizedStrings.GetString("txtCSLastUsed"), name);
          break;
        case CoordinateSystemType.DataStore:
          str = string.Format(LocalizedStrings.GetString("txtCSDataStore"), name);
          break;
        default:
          str = "";
          break;
      }

      return str;
    }
  }
}
