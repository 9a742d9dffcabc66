/*
 * Tree node for either quick properties or rollover tooltips, chosen by its node type, with no
 * model object in its Tag. The first read of ObjectTypes builds an object-type tree from the menu
 * group's matching collection, sorts that collection by display name and asks the main form to
 * refresh its object-types view. The context menu offers restore-default, enabled by the
 * document's reset flag, and a sync command.
 */
using System;
using System.Data;
using System.Windows.Forms;
using MyAutoCAD;
using Autodesk.AutoCAD.Customization;

namespace Autodesk.AutoCAD.Customization
{
    class CUIQuickPropertyNode : CUIContainerTreeNode
    {
        /// <summary>
        /// Only NodeTypes.QuickProperty gets the quick-property image; any other type gets the
        /// rollover tooltip image.
        /// </summary>
        public CUIQuickPropertyNode(CustomizationSection cuiFile, NodeTypes nodeType, string nodeResourceID)
            : base(cuiFile, null, nodeType,
                    (nodeType == NodeTypes.QuickProperty) ? TreeNodeImageIndex.QuickProperty : TreeNodeImageIndex.RolloverTooltip,
                    nodeResourceID, true)
        {
        }

        private bool _objectTypeListHasBeenCreated = false;
        private ObjectTypeCollectionTree _OTCollectionTree;
        public ObjectTypeCollectionTree ObjectTypes
        {
            get
            {
                if (_objectTypeListHasBeenCreated == false)
                {
                    // The flag is set before the build, so the build runs only once even when no
                    // collection is found, and later reads return the same tree.
                    _objectTypeListHasBeenCreated = true;

                    _OTCollectionTree = new ObjectTypeCollectionTree();

                    ObjectTypeCollection objectTypeCollection = null;
                    // Any other node type leaves the collection null and gives an empty tree.
                    if (NodeType == NodeTypes.RolloverTooltip)
                    {
                        objectTypeCollection = this.CUIFile.CustomizationSection.MenuGroup.RolloverTooltipObjectTypes;
                    }
                    else if (NodeType == NodeTypes.QuickProperty)
                    {
                        objectTypeCollection = this.CUIFile.CustomizationSection.MenuGroup.QuickPropertiesObjectTypes;
                    }

                    if (objectTypeCollection != null)
                    {
                        _OTCollectionTree.AddObjectTypesParsedFromCUIFile(objectTypeCollection);

                        CustomizeUtils utils = new CustomizeUtils();
                        // The sort is applied to the menu group's collection after the tree has
                        // taken its entries.
                        utils.SortByDisplayName(objectTypeCollection);

                        // This dereferences MainForm.mainTab, so the main form must exist by the
                        // first read.
                        MainForm.mainTab.UpdateObjectTypesView();
                    }
                }
                return _OTCollectionTree;
            }
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            if (NodeType == NodeTypes.RolloverTooltip)
            {
                // Restore-default is enabled only when CUIFileDoc.CanBeReset is true.
                addMenuItemEx(cm, LocalResources.GetString("CM_QPRestoreDefault"), new EventHandler(cm_RollOverRestoreDefault_Click), CUIFileDoc.CanBeReset);
                
                addEditMenuItem(cm, "CM_QPSyncQuickProps", new EventHandler(cm_QPSyncQuickProps_Click));
            }
            else if (NodeType == NodeTypes.QuickProperty)
            {
                addMenuItemEx(cm, LocalResources.GetString("CM_QPRestoreDefault"), new EventHandler(cm_QPRestoreDefault_Click), CUIFileDoc.CanBeReset);
                
                // Both node types wire their sync item to the same cm_QPSyncQuickProps_Click
                // handler.
                addEditMenuItem(cm, "CM_QPSyncRollover", new EventHandler(cm_QPSyncQuickProps_Click));
            }
        }
    }
}
