/*
 * Represents the primary-command slot of a split button as a command-holder node. Bottom drops are
 * forwarded to CUIParent with the original insertion node, and every other position falls back to
 * the holder logic, which fills the primary command. Only button-type nodes and other
 * primary-command nodes are listed as payloads, all as siblings.
 */
using System.Text;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Represents a CUI Ribbon SplitButtonCommand node.
    /// </summary>
    internal class CUIRibbonSplitButtonCommandNode : CUIRibbonCommandHolderNode
    {
        public CUIRibbonSplitButtonCommandNode(RibbonSplitButtonCommand item, CustomizationSection cuiFile)
            : base(item, cuiFile)
        {
            Text = LocalResources.GetString("Panel_SplitButton_PrimaryCommand_Launcher");
        }

        /// <summary>
        /// Same Tag as Launcher, typed as the split button's command model.
        /// </summary>
        internal RibbonSplitButtonCommand Command
        {
            get { return this.Tag as RibbonSplitButtonCommand; }
        }

        #region CommandList Drop and supported drop payload types

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            if (noMode == MultiSelectTreeview.NodeOverMode.Bottom)
            {
                return CUIParent.OnCommandListDrop(cle, insertionNode, noMode, macroAction);
            }

            return base.OnCommandListDrop(cle, insertionNode, noMode, macroAction);
        }
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
            {
                    new DropPlayloadType (typeof(CUIRibbonSplitButtonCommandNode), AllowedDropType.Sibling),
                    new DropPlayloadType (typeof(CUIRibbonCommandButtonNode), AllowedDropType.Sibling),
                    new DropPlayloadType (typeof(CUIRibbonButtonNode), AllowedDropType.Sibling)
            };
        #endregion
    }
}
