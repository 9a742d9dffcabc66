using System;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>Names the FGDC element whose description the editor shows (the element of the field that has the focus).</summary>
    public class DescriptorEventArgs : EventArgs
    {
        public DescriptorEventArgs(string message) { Message = message; }
        public string Message { get; private set; }
    }
}
