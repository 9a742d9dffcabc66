using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  /// <summary>
  /// This class provides an observable Collection for the object NameStringPair.
  /// </summary>
  public class NameStringPairCollection : ObservableCollection<NameStringPair>
  {
    /// <summary>
    /// Default constructor.
    /// </summary>
    public NameStringPairCollection()
      : base()
    {
    }
  }

}
