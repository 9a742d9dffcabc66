/*
 * Three planar choices; with no explicit values they number 0, 1 and 2.
 */
using System.Windows.Forms;
using Autodesk.Map.Metadata.FGDC;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
	public enum Planar
	{
		mapproj,
		gridsys,
		localp
	};
}
