/*
 * Holds grid color rules in a list that raises change notifications when edited.
 */
using System.Collections.ObjectModel;
using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class GridColorRuleCollection : ObservableCollection<GridColorRule>
    {
    }
}
