namespace Renritor.Map.Gws
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Catches AutoCAD's DROPFILE, OPEN and MAPIMPORT events and fires an event
    /// after dropping the map symbols into the MapGuide window.
    /// </summary>
    public class GwsDisplayModelHelper
    {
        /// <summary>
        /// Return code from the native validator that means the name is acceptable; any other code
        /// counts as invalid.
        /// </summary>
        private const int SymbolNameValid = 5100;

        /// <summary>
        /// Native listener handle; null means none is registered, and this makes RemoveListener
        /// safe to call twice.
        /// </summary>
        private unsafe ResourceManagement.NativeResource* mypListener;

        /// <summary>
        /// Catches AutoCAD's DROPFILE, OPEN and MAPIMPORT events and fires an event
        /// after dropping the map symbols into the MapGuide window.
        /// </summary>
        public unsafe GwsDisplayModelHelper()
        {
            mypListener = null;
        }

        /// <summary>
        /// Unregisters all event handlers in AutoCAD.
        /// </summary>
        public unsafe void RemoveListener()
        {
            if (mypListener != null)
            {
                ResourceManagement.NativeHandle* pFd = NativeMethods.GetFileDescriptorInstance(0L);
                NativeMethods.RemoveListener(pFd, mypListener);
                // Cleared after removal so that a second call does not unregister it again.
                mypListener = null;
            }
        }

        /// <summary>
        /// Persists the AutoCAD DWG drawing into MapGuide as a layer definition.
        /// This event is only fired when AutoCAD operations are performed.
        /// There is no event for opening a new drawing and no change events.
        /// </summary>
        public event EventHandler<GwsDisplayModelEventArgs> LayerFileDropped;

        /// <summary>
        /// Fires a event: LayerFileDropped.
        /// </summary>
        public void raise_LayerFileDropped(object sender, GwsDisplayModelEventArgs e)
        {
            // Does nothing when there are no subscribers.
            if (LayerFileDropped != null)
            {
                LayerFileDropped(sender, e);
            }
        }

        /// <summary>
        /// An event handler that will receive notification that layer settings
        /// have been changed and should be persisted in MapGuide.
        /// </summary>
        public event EventHandler<GwsDisplayModelEventArgs> LayerSettingsModified;

        /// <summary>
        /// Fires a event: LayerSettingsModified.
        /// </summary>
        public void raise_LayerSettingsModified(object sender, GwsDisplayModelEventArgs e)
        {
            if (LayerSettingsModified != null)
            {
                LayerSettingsModified(sender, e);
            }
        }

        /// <summary>
        /// Verify if a string value is a valid resource name (Related to resource id definition)
        /// </summary>
        public static unsafe bool ValidateSymbolName(string symbolName)
        {
            // The string is copied to unmanaged memory as a null-terminated UTF-16 string for the
            // native call, and it is always freed in the finally block.
            IntPtr buffer = Marshal.StringToHGlobalUni(symbolName);
            try
            {
                char* pwcname = (char*)buffer.ToPointer();
                bool success = (NativeMethods.ValidateSymbolDefinitionName(pwcname, true) == SymbolNameValid);

                return success;
            }
            finally
            {
                Marshal.FreeHGlobal(buffer);
            }
        }
    }
}
