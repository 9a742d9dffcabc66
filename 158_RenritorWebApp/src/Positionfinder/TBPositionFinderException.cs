using System;
using System.Runtime.Serialization;

namespace Renritor.Web.App.Positionfinder
{
    /// <summary>
    /// Ausnahme, die im Fehlerfall im Positionfinder geworfen wird
    /// </summary>
    [Serializable()]
    public class TBPositionFinderException : System.Exception
    {
        /// <summary>
        /// Initialisiert eine neue Instanz der Klasse <see cref="TBPositionFinderException"/> ohne Message Text
        /// </summary>
        public TBPositionFinderException()
        {
        }

        /// <summary>
        /// Initialisiert eine neue Instanz der Klasse <see cref="TBPositionFinderException"/>
        /// </summary>
        /// <param name="message">Die Message, die ausgegeben werden soll</param>
        public TBPositionFinderException(String message)
            : base(message)
        {
        }

        /// <summary>
        /// Initialisiert eine neue Instanz der Klasse <see cref="TBPositionFinderException"/>
        /// </summary>
        /// <param name="message">Die Message, die ausgegeben werden soll</param>
        /// <param name="exception">Die Inner Exception die mitgegeben wurde</param>
        public TBPositionFinderException(String message, System.Exception exception)
            : base(message, exception)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TBPositionFinderException"/> class with serialized data.
        /// </summary>
        /// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> that holds the serialized object data about the exception being thrown.</param>
        /// <param name="context">The <see cref="System.Runtime.Serialization.StreamingContext"/> that contains contextual information about the source or destination.</param>
        protected TBPositionFinderException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
