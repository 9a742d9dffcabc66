/*
 * Supplies the disconnect action: it reuses the base action flow and adds only a
 * DisconnectActionVisitor built for the same form.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// A disconnect event
    /// </summary>
    class DisconnectAction : Action
    {
        IActionVisitor visitor;
        
        public DisconnectAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode)
        {
            // Created once per action, so Execute, Commit and Cancel all reach the same visitor.
            this.visitor = new DisconnectActionVisitor(form);
        }

        public override IActionVisitor Visitor
        {
            get { return this.visitor; }
        }
    }
}
