/*
 * Exposes a raw IntPtr window handle through the WinForms IWin32Window interface, returning it
 * unchanged from Handle.
 */
using System;
using System.Windows.Forms;

namespace Renritor.Plot.Api
{
    internal class WindowHandleWrapper : IWin32Window
    {
        IntPtr windowHandle;

        public WindowHandleWrapper(IntPtr handle)
        { windowHandle = handle; }

        public virtual IntPtr Handle
        {
            get { return windowHandle; }
        }
    }
}
