/*
 * Defines the new-item action: the base class's shared flow, driven by one NewActionVisitor
 * created with the form and reused on every call.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class NewAction : Action
    {
        IActionVisitor visitor;

        public NewAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode)
        {
            this.visitor = new NewActionVisitor(form);
        }

        public override IActionVisitor Visitor
        {
            get { return this.visitor; }
        }
    }
}
