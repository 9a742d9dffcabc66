using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Gis.GeoSpatialPlatform.UI
{
	/// <summary>
	/// Computes the width in pixels that item iItem of a combo box needs in its drop-down.
	/// </summary>
	public delegate int ComboBoxItemWidthComputer(Graphics gr, ComboBox cbThis, int iItem);
}
