/*
 * Observable list of GridScaleRange items, watched through CollectionChanged.
 */
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class GridScaleRangeCollection : ObservableCollection<GridScaleRange>
    {
    }
}
