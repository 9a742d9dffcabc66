using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Help organize drop payload types
    /// </summary>
    public class DropPlayloadType
    {
        public DropPlayloadType(Type nodetype, AllowedDropType dropType)
        {
            this.NodeType = nodetype;
            this.DropType = dropType;
        }
        
        /// <summary>
        /// NodeType, the payload item can be dropped on
        /// </summary>
        public Type NodeType { get; private set; }
        /// <summary>
        /// DropType, the allowed drop type for the payload item
        /// </summary>
        public AllowedDropType DropType { get; private set; }
    }
}
