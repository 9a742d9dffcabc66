/*
 * Plugs one ExportXMLActionVisitor, built for the same form, into the base action flow; every read
 * of Visitor returns that instance.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class ExportXMLAction : Action
    {
        IActionVisitor visitor;
        public override IActionVisitor Visitor
        {
            get { return this.visitor; }
        }

        public ExportXMLAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode)
        {
            this.visitor = new ExportXMLActionVisitor(form);
        }
    }
}
