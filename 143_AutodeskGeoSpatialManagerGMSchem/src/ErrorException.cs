using System;
using System.Runtime.Serialization;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// standard exception must be specified in 2 years later
    /// </summary>
    [Serializable()]
    public class ErrorException : Exception, ISerializable
    {
        //
        // For guidelines regarding the creation of new exception types, see
        //    http://msdn.microsoft.com/library/default.asp?url=/library/en-us/cpgenref/html/cpconerrorraisinghandlingguidelines.asp
        // and
        //    http://msdn.microsoft.com/library/default.asp?url=/library/en-us/dncscol/html/csharp07192001.asp
        //

        public ErrorException()
        {
        }

        /// <summary>
        /// Carries only the message of the wrapped error. The inner exception is not kept unless
        /// the two-argument form is used.
        /// </summary>
        public ErrorException(string message)
            : base(message)
        {
        }

        public ErrorException(string message, Exception inner)
            : base(message, inner)
        {
        }

        //
        // This constructor is needed for serialization.
        //
        protected ErrorException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
