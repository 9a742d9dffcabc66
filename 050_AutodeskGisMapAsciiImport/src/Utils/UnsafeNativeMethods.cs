/*
 * Exposes the Win32 SendMessage function from user32.dll so raw messages can be sent to window
 * handles.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.AsciiImport.Utils
{
    internal class UnsafeNativeMethods
    {
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wPar, IntPtr lPar); 
    }
}
