using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for PopMenuItemBase.
	/// </summary>
	public abstract class PopMenuItemBase : CustomizationElement
	{
		internal PopMenuItemBase(PopMenu parent) : base(parent) { }
		
		/// <summary>
		/// The parent menu (PopMenu object) of this item.
		/// </summary>
		public new PopMenu Parent
		{
		    get { return (PopMenu)base.Parent; }
		    set { base.Parent = value; }
		}
	}
}
