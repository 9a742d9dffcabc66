/*
 * Defines the AutoCAD command MAPPUBLISHTOMAPGUIDE, which shows the single FormMapPublish instance
 * as a modeless window owned by AutoCAD's main window. WindowWrapper wraps that native handle as
 * an IWin32Window.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Gis.Map.MapPublish.UI
{
	/// <summary>
	/// Summary description for MapPublishUI.
	/// </summary>
	public class MapPublishUI
	{
		public MapPublishUI()
		{
		}

		[CommandMethod("MAPPUBLISHTOMAPGUIDE", CommandFlags.Session)]
		public static void MapPublish()
		{
            Autodesk.AutoCAD.Windows.Window win = Autodesk.AutoCAD.ApplicationServices.Application.MainWindow;
			FormMapPublish mapPublishForm = FormMapPublish.GetInstance();
			// A form that is already visible is left as it is.
			if (!mapPublishForm.Visible)
			{
				mapPublishForm.ShowInTaskbar = false;
				mapPublishForm.Show(new WindowWrapper(win.Handle));
				mapPublishForm.BringToFront();
			}
		}
	}

	internal class WindowWrapper : System.Windows.Forms.IWin32Window
	{
		private IntPtr m_hwnd;

		public WindowWrapper (IntPtr handle)
		{
			m_hwnd = handle;
		}

		public IntPtr Handle
		{
			get
			{
				return (m_hwnd);
			}
		}
	}
}
