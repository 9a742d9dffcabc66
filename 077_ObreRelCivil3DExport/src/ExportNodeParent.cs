/*
 * Represents a grouping node that has only a name. The constructor marks it as a node parent
 * through the inherited flag, and its debug text is the base element text unchanged.
 */
using System.Text;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

using Autodesk.AECC.Interop.UiLand;

using Autodesk.AECC.Interop.UiRoadway;


namespace ObreRel.Civil3D.Export
{
	public class ExportNodeParent : ExportElement
	{
		// properties
		public override ExportElementType ElementType
		{
			get { return ExportElementType.NodeParent; }
		}

		// constructor
		public ExportNodeParent(string name)
		{
			// basic data
			this.Name = name;
			elementIsNodeParent = true;
		}

		// debug
		public override string AsString()
		{
			var sb = new StringBuilder();
			sb.Append(base.AsString());
			return sb.ToString();
		}
	}
}
