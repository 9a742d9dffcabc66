/*
 * Observable list of Override entries that raises change events as its items change.
 */
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class OverrideCollection : ObservableCollection<Override>
    {
        public OverrideCollection()
        {
        }
    }
}
