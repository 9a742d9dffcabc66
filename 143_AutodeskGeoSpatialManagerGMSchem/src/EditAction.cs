/*
 * Ties an editing action on a tree item to an EditActionVisitor built once from the form and, when
 * given, a dialog. The shorter constructor passes a null dialog, and Visitor hands back that same
 * instance on every call.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class EditAction : Action
    {
        private IActionVisitor visitor;

        public EditAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode)
        {
            this.visitor = new EditActionVisitor(form, null);
        }

        public EditAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode,
            BaseControl dialog)
            : base(form, curItem, curNode)
        {
            this.visitor = new EditActionVisitor(form, dialog);
        }

        #region Method Overrides

        public override IActionVisitor Visitor
        {
            get
            {
                return this.visitor;
            }
        }

        #endregion
    }
}
