/*
 * Event data naming the selected metadata element for MetadataElementSelectedHanlder handlers; the
 * name is fixed at construction and can only be read afterwards.
 */
using System;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Metadata
{
    public class MetadataElementSelectedEventArgs : System.EventArgs
    {
        private string _elementName;

        public MetadataElementSelectedEventArgs(string elementName)
        {
            _elementName = elementName;
        }

        public string ElementName
        {
            get { return _elementName; }
        }
    }
}
