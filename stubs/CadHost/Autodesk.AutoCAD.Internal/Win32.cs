// Stand-in for the CAD program's Win32 interop helpers (Autodesk.AutoCAD.Internal.Win32, WndMsg):
// window message numbers and the painting calls a control uses to draw without flicker.
using System;
using System.Runtime.InteropServices;

namespace Autodesk.AutoCAD.Internal
{
    public static class WndMsg
    {
        public const int WM_PAINT = 0x000F;
        public const int WM_PRINTCLIENT = 0x0318;
        public const int TVM_DELETEITEM = 0x1100 + 1;
    }

    public static class Win32
    {
        [StructLayout(LayoutKind.Sequential)]
        public struct RECT
        {
            public int left, top, right, bottom;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct PAINTSTRUCT
        {
            public IntPtr hdc;
            public int fErase;
            public RECT rcPaint;
            public int fRestore;
            public int fIncUpdate;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
            public byte[] rgbReserved;
        }

        // The console host draws its windows through the toolkit (Windows Forms under Mono), not
        // user32: no window reports an update region, so controls paint the usual way.
        public static int GetUpdateRect(IntPtr hWnd, out RECT rect, bool erase)
        {
            rect = new RECT();
            return 0;
        }

        public static IntPtr BeginPaint(IntPtr hWnd, out PAINTSTRUCT paint)
        {
            paint = new PAINTSTRUCT();
            return IntPtr.Zero;
        }

        public static bool EndPaint(IntPtr hWnd, ref PAINTSTRUCT paint) { return true; }
    }
}
