namespace Autodesk.Aec.UI.Ribbon
{
  using System;
  using System.Collections.Specialized;
  using Ap = Autodesk.AutoCAD.ApplicationServices;

  /// <summary>
  /// Supplies the endcap style names for the current selection to the ribbon
  /// </summary>
  public class EndCapNamesConverter : System.Windows.Data.IValueConverter
  {

    /// <summary>
    /// Convert StringCollection to string depending on what the endcap type is
    /// </summary>
    /// <param name="value">StringCollection object</param>
    /// <param name="parameter">Name of endcap type</param>
    /// <returns>String containing endcap style name</returns>
    /// <returns>null if value is not StringCollection</returns>
    /// <returns>null if parameter is not a valid endcap name</returns>
    public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
    {
      // validate StringCollection
      if (value == null)
      {
        // A non-null value that is not a StringCollection throws on the cast below rather than
        // returning null.
        return null;
      }

      // Value should contain a string collection
      StringCollection scIn = (StringCollection)value;

      // Parameter will be the name of the endcap type
      string endcapStyleType = System.Convert.ToString(parameter);
      string endcapStylePropertyName = "";

      // Validate endcap type and save correct style property name
      if (endcapStyleType == "StartingEndcapStyle")
      {
        endcapStylePropertyName = "StartingEndcapStyleName";
      }
      else if (endcapStyleType == "EndingEndcapStyle")
      {
        endcapStylePropertyName = "EndingEndcapStyleName";
      }
      else if (endcapStyleType == "OpeningEndcapStyle")
      {
        endcapStylePropertyName = "EndcapStyleName";
      }
      else
      {
        // Any other parameter, including a null one, yields null instead of the list.
        return null;
      }

      // Get common properties for the current selection
      Autodesk.AutoCAD.Windows.Data.CommonProperties commonProperties = Ap.Application.UIBindings.Collections.Selection.CommonProperties;
      // With no common properties the collection is returned unchanged.
      if (commonProperties != null)
      {
        if (endcapStyleType == "OpeningEndcapStyle")
        {
          // Only applicable to anchored endcaps
          Autodesk.AutoCAD.Windows.Data.CommonProperty commonPropertyAnchored = commonProperties["IsAnchoredToWall"];
          // When the selection has no IsAnchoredToWall property, the anchored check is skipped and
          // the style lookup below still runs.
          if (commonPropertyAnchored != null)
          {
            // If there isn't one or if it is set to false exit
            if (commonPropertyAnchored.GetValue() == null || ((bool)commonPropertyAnchored.GetValue()) == false)
            {
              // The incoming collection itself is emptied and returned, so an opening not anchored
              // to a wall shows no style names at all, not just no "varies" entry.
              scIn.Clear();
              return scIn;
            }
          }
        }

        Autodesk.AutoCAD.Windows.Data.CommonProperty commonProperty = commonProperties[endcapStylePropertyName];
        if (commonProperty != null)
        {
          string endcapStyle = (string)commonProperty.GetValue();

          if (endcapStyle == null)
          {
            // If none or multiple styles than add varies
            string strVaries = StringResourceManager.GetString("strVaries");
            // A null common value means the selection holds no style or differing styles; the
            // "varies" entry is appended to the same collection that was passed in.
            scIn.Add(strVaries);
          }
        }
      }

      return scIn;
    }

    /// <summary>
    /// Not supported
    /// </summary>
    public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
    { 
        // The ribbon binding only reads names from this converter.
        throw new NotSupportedException(); 
    }
  }
}
