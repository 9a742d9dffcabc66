/*
 * Defines the base exception type for the map service's errors. It has the usual message and
 * inner-exception constructors, plus the serialization constructor.
 */
using System;
using System.Runtime.Serialization;

namespace Renritor.Map.Gws
{
    /// <summary>Base of the errors of the map service in the drawing.</summary>
    [Serializable]
    public class GwsInterfaceException : System.Exception
    {
        public GwsInterfaceException(string message, System.Exception innerException) : base(message, innerException)
        {
        }

        public GwsInterfaceException(string message) : base(message)
        {
        }

        public GwsInterfaceException()
        {
        }

        /// <summary>
        /// Lets a serialized instance be restored: the base reads back the stored message and inner
        /// exception.
        /// </summary>
        protected GwsInterfaceException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
