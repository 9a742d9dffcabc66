using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    public class SaveToDataStoreAction : Action {
        private IActionVisitor visitor;

        /// <summary>
        /// The visitor is bound to the form here, and Visitor returns this same instance for the
        /// action's lifetime.
        /// </summary>
        public SaveToDataStoreAction(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
            : base(form, curItem, curNode) {
            visitor = new SaveToDataStoreActionVisitor(form);
        }

        override public IActionVisitor Visitor {
            get {
                return visitor;
            }
        }
    }
}
