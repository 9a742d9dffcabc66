using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    ///<summary>
    ///Defines the symbol using the propertis in SymbolInstance.
    ///SymbolInstance is a type of LayerDefinition that determines how a point
    ///is rendered on the map.  SymbolInstance objects can be either simple or compound.
    ///If the ResourceId field is empty, the SimpleSymbolDefinition is used.
    ///If a Resource id us provided, the CompoundSymbolDefinition is loaded and the 
    ///symbol instance is drawn with the compound symbol.  
    ///</summary>
    public partial class SymbolInstance : LayerDefinitionObject
    {}
    
    ///<summary>
    ///Collection of SymbolInstance objects
    ///</summary>
    public partial class SymbolInstanceCollection : ObservableCollection<SymbolInstance>
    {}
   
    

    ///<summary>
    ///Defines the mark symbol using the properties in MarkSymbol.
    ///The MarkSymbol type determines how an individual mark, or point
    ///in a SimpleSymbol is rendered.  A point may be rendered with
    ///multiple SimpleSymbols, each with a different associated MarkSymbol.
    ///</summary>
    public partial class MarkSymbol : Symbol
    {}
    ///<summary>
    /// ChannelBand 
    ///</summary>
    public partial class ChannelBand : LayerDefinitionObject
    { }
}
