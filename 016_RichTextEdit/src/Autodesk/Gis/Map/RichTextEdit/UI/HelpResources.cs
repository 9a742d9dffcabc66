using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.RichTextEdit.UI
{
    /// <summary>
    /// The help file of the CAD program, as its native core reports it.
    /// </summary>
    internal static class HelpResources
    {
        [DllImport("accore.dll", EntryPoint = "acedGetContextHelpFile", CallingConvention = CallingConvention.Cdecl)]
        internal static extern unsafe char* GetHelpFilePath();
    }
}
