using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    public class SaveActon : Action {
        private IActionVisitor visitor;

        /// <summary>
        /// The visitor is bound to the form here, and Visitor returns this same instance for the
        /// action's lifetime.
        /// </summary>
        public SaveActon(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode) {
            visitor = new SaveActionVisitor(form);
        }

        override public IActionVisitor Visitor {
            get {
                return visitor;
            }
        }
    }
}
