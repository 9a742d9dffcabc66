/*
 * Base for elements owned by a Toolbar: passes the toolbar up as parent and returns it through a
 * Toolbar-typed Parent property.
 */
using System.Xml.Serialization;
using System.Windows;
namespace Autodesk.AutoCAD.Customization
{
    public class ToolbarItemBase : CustomizationElement
    {
        internal ToolbarItemBase(Toolbar parent) : base(parent)
        {}
        [XmlIgnore()]
        public new Toolbar? Parent 
        { 
            get
            {
                return (Toolbar)base.Parent!;
            }
            set
            { base.Parent = value; }
        }
    }
}
