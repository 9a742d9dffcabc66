using System;
namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// <para>Class used for representing a Ribbon DialogBoxLauncher.</para>
  /// </summary>
  public class RibbonDialogBoxLauncher : RibbonCommandHolder
  {
    /// <summary>
    /// The launcher keeps its own key tip; the command holder base has none.
    /// </summary>
    private string msKeyTip;

    internal RibbonDialogBoxLauncher() : base(null)
    {
    }

    public RibbonDialogBoxLauncher(RibbonPanelSource ribbonPanelSource) : base(ribbonPanelSource)
    {
    }

    /// <summary>
    /// <para>Gets or sets the key tip for a RibbonDialogBoxLauncher. Key tips allow you to access a command
    /// using the keyboard instead of the mouse. If empty the key tip is created automatically.</para>
    /// </summary>
    public string KeyTip
    {
      get
      {
        return msKeyTip;
      }

      set
      {
        if (KeyTip != value)
        {
          // The same rule as other ribbon items applies: more than three characters is ignored,
          // while null or empty is stored.
          if (value != null && value.Length > 3)
          {
            return;
          }
          else
          {
            msKeyTip = value;
            UpdateRevision();
          }
        }
      }
    }

    private void CopyProperties(RibbonItem source)
    {
      RibbonDialogBoxLauncher item = source as RibbonDialogBoxLauncher;
      if (item == null)
        return;

      KeyTip = item.KeyTip;
    }

    public override void CopyFrom(RibbonItem source)
    {
      base.CopyFrom(source);

      // The command ID or macro is copied by the base first, then the key tip.
      this.CopyProperties(source);
    }

    public override void Replace(CustomizationElement element)
    {
      base.Replace(element);
      RibbonDialogBoxLauncher item = element as RibbonDialogBoxLauncher;
      if (item == null)
      {
        throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
      }

      this.CopyProperties(item);
    }

    /// <summary>
    /// <para>Fills in the information in the passed PropertyBag.</para>
    /// </summary>
    public override void FillPropertyBag(IPropertyBag bag)
    {
      // The base bag filling is not called, so macro properties are not listed for a launcher.
      string item = LocalAPIResources.GetString("NAME_MenuItem");
      string description = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), item);
      bag.AddProperty(this, "CommandID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string),
        Util.PROP_CAT_Advanced, description, CommandID, true);
      // KeyTip is shown in the editor only when one is already set.
      if (!string.IsNullOrEmpty(KeyTip))
      {
        bag.AddProperty(this, "KeyTip", LocalAPIResources.GetString("PROP_Name_KeyTip"), typeof(string),
        Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_KeyTip"), KeyTip);
      }
    }
  }
}
