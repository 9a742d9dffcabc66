/*
 * Observable list of AreaRule items that raises events on add, remove or replace.
 */
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class AreaRuleCollection : ObservableCollection<AreaRule>
    {
    }
}
