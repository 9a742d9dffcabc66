/*
 * An observable list of sheets whose change events DrawingSource listens to.
 */
using System.Collections.ObjectModel;
using System.Windows;

namespace Autodesk.Gis.ObjectModels.DrawingSource
{
	public class SheetCollection : ObservableCollection<Sheet>
	{
		public SheetCollection() : base()
		{
		}
	}
}
