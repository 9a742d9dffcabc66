/*
 * A ListBox that hands focus to its parent whenever it loses focus, then lets the base class
 * process the message.
 */
using System.Windows.Forms;

namespace Autodesk.Gis.Map.AsciiImport.Controls
{
	internal class CustomListBox : ListBox
	{
		private const int WM_KILLFOCUS = 0x0008;

		public CustomListBox()
		{
		}

        protected override void WndProc(ref Message msg)
		{
			switch(msg.Msg)
			{
				case WM_KILLFOCUS:
					this.Parent.Focus();
					break;
			}

			base.WndProc (ref msg);
		}
	}
}
