namespace Autodesk.Gis.Map.UI.DataExtension
{
    /// <summary>The join dialog's tree of the secondary table: the data-name tree of the site's
    /// feature sources (017).</summary>
    public class DataNameComboBoxTree : Autodesk.Gis.Map.UI.DataNameComboBoxTree
    {
    }
}
