/*
 * Defines a connect action that keeps the base action's form, item and node, and gives a
 * ConnectActionVisitor, built once from the same form, as its visitor.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ConnectAction:Action
    {
        private IActionVisitor visitor;
        public ConnectAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode)
        {
            this.visitor = new ConnectActionVisitor(form);
        }

        public override IActionVisitor Visitor
        {
            get 
            {
                return this.visitor;
            }
        }
    }
}
