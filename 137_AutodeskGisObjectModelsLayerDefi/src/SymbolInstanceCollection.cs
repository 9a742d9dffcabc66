using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{ 
    public partial class SymbolInstanceCollection : ObservableCollection<SymbolInstance>
    {
        #region "Constructors"
        //No default value constructor
        public SymbolInstanceCollection()
        {
        }
        #endregion
    }
}
