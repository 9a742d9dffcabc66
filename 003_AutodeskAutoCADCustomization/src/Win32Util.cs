/*
 * Wraps the user32 calls that read and write a window's style bits, and ModifyStyle clears and
 * sets flags in one step, skipping the write when nothing changes.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.AutoCAD.Customization
{
    internal static class Win32Util
    {
        public const int GWL_STYLE = -16;
        public const int WS_MINIMIZEBOX = 0x20000;
        public const int WS_MAXIMIZEBOX = 0x10000;

        [DllImport("USER32.DLL", EntryPoint = "SetWindowLong")]
        public static extern int SetWindowLong(IntPtr hWnd, int nIndex, int dwNewLong);

        [DllImport("USER32.DLL", EntryPoint = "GetWindowLong")]
        public static extern int GetWindowLong(IntPtr hWnd, int nIndex);

        public static void ModifyStyle(IntPtr hWnd, int remove, int add)
        {
            int style = GetWindowLong(hWnd, GWL_STYLE);
            // For example, style 0x30000 with remove set to both box flags and add 0 gives 0; if
            // the result equals the old style, SetWindowLong is not called.
            int newStyle = (style & ~remove) | add;
            if (style == newStyle)
                return;

            SetWindowLong(hWnd, GWL_STYLE, newStyle);
        }
    }
}
