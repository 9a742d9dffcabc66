/*
 * Combo box entry holding a data store name and a layer name; only the layer name is displayed
 * through ToString, while Name carries the data store name.
 */
namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  internal class SurveyDataStoreComboboxItem
  {
    private string fsdName;
    private string layerName;

    public SurveyDataStoreComboboxItem(string fsdName, string layerName)
    {
      this.fsdName = fsdName;
      this.layerName = layerName;
    }

    public string Name
    {
      get { return fsdName; }
      set { fsdName = value; }
    }

    public string LayerName
    {
      get { return layerName; }
      set { layerName = value; }
    }

    public override string ToString()
    {
      return layerName;
    }
  }
}
