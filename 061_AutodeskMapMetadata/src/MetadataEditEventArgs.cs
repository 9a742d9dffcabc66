/*
 * Carries the Metadata object of an edit event to MetadataEditEventHandler subscribers; it is set
 * in the constructor and only readable afterwards.
 */
using System;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Metadata
{
    public class MetadataEditEventArgs : EventArgs
    {
        private Metadata _metadata;
        public Metadata Metadata
        {
            get { return _metadata; }
        } 

        public MetadataEditEventArgs(Metadata metadata)
        {
            _metadata = metadata;
        }

    }
}
