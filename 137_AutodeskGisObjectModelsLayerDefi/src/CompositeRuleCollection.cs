/*
 * Observable list of CompositeRule items.
 */
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class CompositeRuleCollection : ObservableCollection<CompositeRule>
    {
    }
}
