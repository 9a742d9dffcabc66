/*
 * Holds the user32 SendMessage import, which takes the handle and both parameters as int, along
 * with message number constants that the static constructor assigns.
 */
using System.Runtime;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.UI
{
    internal struct Win32
    {
        [DllImport("User32.dll", CharSet = CharSet.Ansi, ExactSpelling = false)]
        [MethodImpl(MethodImplOptions.ForwardRef)]
        public static extern int SendMessage(int hWnd, int msg, int wPar, int lPar);

        public static int LVM_FIRST;
        public static int LVM_SCROLL;
        public static int LVM_GETCOLUMNORDERARRAY;
        public static int WM_PAINT;
        public static int WM_HSCROLL;
        public static int WM_VSCROLL;

        static Win32()
        {
            WM_VSCROLL = 0x115;
            WM_HSCROLL = 0x114;
            WM_PAINT = 15;
            LVM_FIRST = 0x1000;
            // List-view messages are offsets from LVM_FIRST: 0x1000 + 20 gives 0x1014, and 0x1000
            // + 59 gives 0x103B.
            LVM_SCROLL = LVM_FIRST + 20;
            LVM_GETCOLUMNORDERARRAY = LVM_FIRST + 59;
        }
    }
}
