/*
 * Specializes the command-holder node for a panel's dialog box launcher. Unlike its base, it also
 * accepts ribbon controls from the command list, but only those whose exact runtime type is the
 * plain RibbonButton. Such a drop stores the control's Uid as the command ID, while a menu macro
 * is copied in wherever over the node it lands.
 */
using System.Text;
using System.Windows.Forms;
using Autodesk.AutoCAD.Interop;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Represents a CUI Ribbon DialogBoxLauncher node.
    /// </summary>
    internal class CUIRibbonDialogBoxLauncherNode : CUIRibbonCommandHolderNode
    {
        public CUIRibbonDialogBoxLauncherNode(RibbonDialogBoxLauncher item, CustomizationSection cuiFile)
            : base(item, cuiFile)
        {
            Text = LocalResources.GetString("Panel_Dialog_Box_Launcher");
        }

        /// <summary>
        /// Same Tag as Launcher, typed as the launcher model.
        /// </summary>
        internal RibbonDialogBoxLauncher DialogBoxLauncher
        {
            get { return this.Tag as RibbonDialogBoxLauncher; }
        }

        #region CommandList Drop and supported drop payload types
        internal override void OnDragOver(DragEventArgs e)
        {
            // For a non-empty command list, the drag is refused as soon as one entry is neither a
            // macro nor a ribbon control, or is a control that is not a plain button; otherwise
            // the effect is left unchanged. The base check, and with it the top-third rule, is
            // skipped for command lists and applies only to other payloads.
            CommandList cl = (CommandList)e.Data.GetData(typeof(CommandList));
            if (cl != null && cl.Count > 0)
            {
                foreach (CommandListEntry cle in cl)
                {
                    if (cle.isMenuMacro == false && cle.IsRibbonControl == false)
                    {
                        e.Effect = DragDropEffects.None;
                        break;
                    }
                    if (cle.IsRibbonControl && !IsRibbonButton(cle.Uid))
                    {
                        e.Effect = DragDropEffects.None;
                        break;
                    }
                }
                return;
            }
            base.OnDragOver(e);
        }

        private bool IsRibbonButton(string id)
        {
            Autodesk.Windows.RibbonItem item = Autodesk.AutoCAD.Internal.Windows.RibbonContent.GetRibbonControl(id);
            if (item == null)
                return false;
            if (item is Autodesk.Windows.RibbonButton == false)
                return false;
            // The full-name comparison rejects any type derived from RibbonButton, which the is
            // test above still lets through.
            return item.GetType().FullName == "Autodesk.Windows.RibbonButton";
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            // noMode is not consulted here, so top, middle and bottom drops all fill this
            // launcher.
            if (cle.IsRibbonControl)
            {
                if (!IsRibbonButton(cle.Uid))
                    return null;
                Launcher.CommandID = cle.Uid;
                return this;
            }

            MenuMacro item = cle.MenuMacro;

            if (item == null)
                return null;

            Launcher.CopyFrom(item);
            return this;
        }
        /// <summary>
        /// Only the two button node kinds may be dropped, and both are marked Child.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
            {
                    new DropPlayloadType (typeof(CUIRibbonCommandButtonNode), AllowedDropType.Child),
                    new DropPlayloadType (typeof(CUIRibbonButtonNode), AllowedDropType.Child)
            };
        #endregion
    }
}
