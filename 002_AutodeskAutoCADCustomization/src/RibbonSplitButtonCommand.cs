namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// <para>Class used for representing a RibbonSplitButtonCommand.</para>
  /// </summary>

  public class RibbonSplitButtonCommand : RibbonCommandHolder
  {
    internal RibbonSplitButtonCommand() : base(null)
    {
    }

    public RibbonSplitButtonCommand(RibbonSplitButton splitbutton) : base(splitbutton)
    {
    }

    /// <summary>
    /// <para>Copies properties from provided ribbon item.</para>
    /// <param name="source">The ribbon item to be copied.</param> 
    /// </summary>
    public override void CopyFrom(RibbonItem source)
    {
      // A RibbonButton source is ignored entirely, and no base values are copied from it either.
      if (source is RibbonButton)
        return;
      base.CopyFrom(source);
    }
  }
}
