/*
 * Win32 window messages, list view messages and header notification codes, as integer values for
 * native calls.
 */
namespace Autodesk.Gis.Map.AsciiImport.Utils
{
    internal enum WindowMessages
    {
        WM_HSCROLL = 0x0114,
        WM_VSCROLL = 0x0115,
        WM_SIZE = 0x0005,
        WM_NOTIFY = 0x004E,
        WM_KILLFOCUS = 0x0008,

        LVM_FIRST = 0x1000,      // ListView messages
        /// <summary>
        /// LVM_FIRST plus 59 gives 0x103B.
        /// </summary>
        LVM_GETCOLUMNORDERARRAY = (LVM_FIRST + 59),
        
        // Header Control Notifications  
        HDN_FIRST = (0 - 300),
        /// <summary>
        /// Header codes count down from HDN_FIRST, so this is -310.
        /// </summary>
        HDN_BEGINDRAG = (HDN_FIRST - 10),
        HDN_ITEMCHANGINGA = (HDN_FIRST - 0),
        HDN_ITEMCHANGINGW = (HDN_FIRST - 20),
    }
}
