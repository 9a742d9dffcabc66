/*
 * Observable list of FeatureTypeStyle items that raises change events on add, remove or replace.
 */
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class FeatureTypeStyleCollection : ObservableCollection<FeatureTypeStyle>
    {
        public FeatureTypeStyleCollection()
        {
        }
    }
}
