/*
 * Carries what a read event reports: element type, an info string, details and the stream
 * position. These can be set one by one or all at once through the four-argument constructor.
 */
using System;

namespace ObreRel.Data.Vesper {
    public sealed class VesperReadEventArgs : EventArgs {
        public string ElementType { get; set; }
        public string EventInfo { get; set; }
        public string Details { get; set; }
        public long FilePosition { get; set; }

        public VesperReadEventArgs() { }

        public VesperReadEventArgs(string elementType, string eventInfo, string details, long filePosition) {
            ElementType = elementType;
            EventInfo = eventInfo;
            Details = details;
            FilePosition = filePosition;
        }
    }
}
