/*
 * Exposes the Win32 SetFocus call so code can move keyboard focus to a window handle.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class WindowHelper
    {
        #region External API
        [DllImport("user32.dll")]
        public static extern void SetFocus(IntPtr handle);
        #endregion
    }
}
