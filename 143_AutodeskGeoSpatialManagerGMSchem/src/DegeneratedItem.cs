/*
 * Defines a placeholder item that has its own tree node type but offers no commands, accepts no
 * visitor and reports an empty child type name.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class DegeneratedItem : Item
    {
        public override ItemTreeNode CreateTreeNode()
        {
            return new DegenerateNode(this);
        }

        public DegeneratedItem(Item parent, String internalname, String name, String desc) 
            : base(parent, internalname, name, desc, true)
        {
            
        }

        /// <summary>
        /// This returns null rather than an empty array, so callers must check before iterating.
        /// </summary>
        public override string[] EnumerateCommands()
        {
            // not supported
            return null;
        }

        /// <summary>
        /// This returns false without calling any visit method, so a command run on this item does
        /// nothing.
        /// </summary>
        public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public override string ChildTypeName
        {
            get { return ""; }
        }
    }

}
