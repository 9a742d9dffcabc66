/*
 * Base class for toolbar-like container nodes in the customization tree. It keeps dashboard and
 * ribbon control entries out of them, both when a command list is dragged over and when copied
 * items are pasted.
 */
using MultiSelectTreeview = Autodesk.AutoCAD.Customization.MultiSelectTreeview;

namespace Autodesk.AutoCAD.Customization
{
  class CUIAbstractToolbarNode : CUIContainerTreeNode
  {
    /// <summary>
    /// Drop payload rules: item, separator and control nodes may be dropped only as children, while
    /// toolbar, flyout and menu nodes may be dropped either way.
    /// </summary>
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
    {
      new DropPlayloadType(typeof(CUIToolbarItemNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIToolbarItemSeparatorNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIToolbarControlNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIToolbarNode), AllowedDropType.Both),
      new DropPlayloadType(typeof(CUIToolbarFlyoutNode), AllowedDropType.Both),
      new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Both)
    };

    protected CUIAbstractToolbarNode(CustomizationSection cuiFile,
                           object tag,  //tag
                           NodeTypes nodeType,
                           TreeNodeImageIndex imageIndex,
                           string labelOrResourceId,
                           bool isResourceId)
      : base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
    {
    }

    internal override void OnCommandListDragOver(CommandList cmdList,
                                                 ref System.Windows.Forms.DragDropEffects effect)
    {
      // A single dashboard or ribbon control entry blocks the whole drag; otherwise the effect is
      // left as the caller set it.
      if (cmdList != null && cmdList.Count > 0)
        foreach (CommandListEntry cle in cmdList)
          if (cle.IsDashboardControl || cle.IsRibbonControl)
          {
            effect = System.Windows.Forms.DragDropEffects.None;
            return;
          }
    }

    internal override bool IsPasteAllowed()
    {
      // A paste is refused if even one copied item is a dashboard or ribbon control entry; only
      // when none is does the base rule decide.
      foreach (object o in MainForm.mainTab.mCopiedItems)
      {
        if (o != null && o is CommandListEntry)
        {
          CommandListEntry cle = o as CommandListEntry;
          if (cle.IsDashboardControl || cle.IsRibbonControl)
            return false;
        }
      }
      return base.IsPasteAllowed();
    }
  }
}
