/*
 * Mirrors the Win32 notification header carried by WM_NOTIFY messages.
 */
using System;

namespace Autodesk.Gis.Map.AsciiImport.Utils
{
    internal struct NMHDR
    {
        public IntPtr hwndFrom;
        public IntPtr idFrom;
        public int code;
    };
}
