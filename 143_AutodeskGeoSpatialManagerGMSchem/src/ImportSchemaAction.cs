using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Action of service action nodes
    /// It supports to Import schema.
    /// In this section, the class is a container of command.
    /// </summary>
    internal class ImportSchemaAction : Action
    {
        /// <summary>
        /// get visitor
        /// </summary>
        private IActionVisitor visitor;
        /// <summary>
        /// get visitor
        /// </summary>
        public override IActionVisitor Visitor
        {
            get
            {
                return visitor;
            }
        }
        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="form"></param>
        /// <param name="curItem">parent Item</param>
        /// <param name="curNode">parent Node</param>
        public ImportSchemaAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode)
        {
            // The visitor is created once per action and bound to the editor form. The Visitor
            // property always returns this same instance.
            visitor = new ImportSchemaActionVisitor(form);
        }
    }
}
