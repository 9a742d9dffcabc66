using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  /// <summary>
  /// This class provides an observable Collection for the object PointRule.
  /// </summary>
  public class PointRuleCollection : ObservableCollection<PointRule>
  {
    /// <summary>
    /// Default constructor.
    /// </summary>
    public PointRuleCollection()
      : base()
    {
    }
  }

}
