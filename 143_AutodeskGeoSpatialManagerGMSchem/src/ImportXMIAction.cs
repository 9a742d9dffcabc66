using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// This Class contains all the information and Visitor to import the Schemas from an XMI file.
    /// </summary>
    internal class ImportXMIAction : Action
    {
        private IActionVisitor visitor;

        public override IActionVisitor Visitor
        {
            get { return visitor; }
        }

        public ImportXMIAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode)
        {
            // The visitor is created once for each action and is bound to the form that is passed
            // in.
            visitor = new ImportXMIActionVisitor(form);
        }
    }
}
