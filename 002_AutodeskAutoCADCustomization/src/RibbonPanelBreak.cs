namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// Class used for representing a Ribbon Panel Break.
  /// </summary>
  public class RibbonPanelBreak : RibbonItem
  {
    internal RibbonPanelBreak() : base(null)
    {
      // All panel breaks share this fixed Id. The class adds no settings of its own, so copy and
      // replace are inherited unchanged.
      Id = "AcRibbonPanelBreak";
    }

    /// <summary>
    /// Constructor initializing the parent element
    /// </summary>
    /// <param name="parent">Parent of the object</param>
    public RibbonPanelBreak(RibbonPanelSource parent) : base(parent)
    {
      Id = "AcRibbonPanelBreak";
    }
  }
}
