/*
 * Binds a delete action to the given form, item and tree node, and hands out a DeleteActionVisitor
 * built from the form as its Visitor.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    class DeleteAction : Action {
        IActionVisitor visitor;

        public override IActionVisitor Visitor {
            get {
                return visitor;
            }
        }

        public DeleteAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode) {
            visitor = new DeleteActionVisitor(form);
        }
    };
}
