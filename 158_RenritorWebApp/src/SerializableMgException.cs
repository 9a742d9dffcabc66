/*
 * Wraps a MapGuide MgException in an ordinary serializable exception, keeping its message,
 * concrete type name and stack trace as plain strings. The MgException object itself is not kept,
 * so only these strings travel when the exception is serialized. GetObjectData writes the two
 * extra strings, and the protected constructor reads them back under the same keys.
 */
using System;
using System.Text;
using OSGeo.MapGuide;
using System.Runtime.Serialization;

namespace Renritor.Web.App
{
    using Exception = System.Exception; // System's, not the namespace Renritor.Exception
    [Serializable()]
    public class SerializableMgException : Exception
    {
        /// <summary>
        /// These keys are shared by GetObjectData and the deserializing constructor; renaming one
        /// side breaks reading.
        /// </summary>
        private const string SERIALIZATION_NAME_EXCEPTION_TYPE = "SerializableMgException.TypeName";
        private const string SERIALIZATION_NAME_INNER_STACKTRACE = "SerializableMgException.InnerStackTrace";

        public string TypeName
        {
            get;
            private set;
        }
        public string InnerStackTrace
        {
            get;
            private set;
        }
        public SerializableMgException(MgException exception)
            : base(exception.Message)
        {
            this.TypeName = exception.GetType().FullName;;
            this.InnerStackTrace = exception.StackTrace;
        }
        /// <summary>
        /// These constructors leave TypeName and InnerStackTrace null, and GetObjectData then
        /// stores them as null.
        /// </summary>
        public SerializableMgException(string message) : base(message) { }
        public SerializableMgException(string message, Exception inner) : base(message, inner) { }
        protected SerializableMgException(
          SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.TypeName = info.GetString(SERIALIZATION_NAME_EXCEPTION_TYPE);
            this.InnerStackTrace = info.GetString(SERIALIZATION_NAME_INNER_STACKTRACE);
        }
         
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, StreamingContext context)
        {
            // The base call stores the message and any inner exception before the two extra values
            // are added.
            base.GetObjectData(info, context);
            info.AddValue(SERIALIZATION_NAME_EXCEPTION_TYPE, TypeName);
            info.AddValue(SERIALIZATION_NAME_INNER_STACKTRACE, this.InnerStackTrace);
        }
    }
}
