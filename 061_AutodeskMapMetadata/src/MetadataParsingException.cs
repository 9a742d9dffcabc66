/*
 * Exception type with the three usual constructors, each passing its message and inner exception
 * straight to System.Exception; it adds no state.
 */
using System;

namespace Autodesk.Map.Metadata
{
    public class MetadataParsingException : System.Exception
    {
        public MetadataParsingException()
            : base()
        { }
        public MetadataParsingException(string message)
            : base(message)
        { }
        public MetadataParsingException(string message, Exception innerException)
            : base(message, innerException)
        { }
    }
}
