using System;
using System.Runtime.Serialization;

namespace Renritor.Exception
{
    /// <summary>
    /// What the exception dialog offers the user after an error.
    /// </summary>
    public enum Response
    {
        Continue,
        ExitProgram
    }

    /// <summary>
    /// Base of the product's exceptions. A message with parameters is a format whose {0}.. take
    /// them; a subclass may fix the dialog's response (for example, always end the program).
    /// </summary>
    [Serializable]
    public class RenritorException : System.Exception
    {
        private readonly string[] parameters;

        public RenritorException()
        {
        }

        public RenritorException(string message)
            : base(message)
        {
        }

        public RenritorException(string message, System.Exception innerException)
            : base(message, innerException)
        {
        }

        public RenritorException(string message, string[] parameters)
            : this(message, null, parameters)
        {
        }

        public RenritorException(string message, System.Exception innerException, string[] parameters)
            : base(Format(message, parameters), innerException)
        {
            this.parameters = parameters;
        }

        protected RenritorException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            parameters = (string[])info.GetValue("Parameters", typeof(string[]));
        }

        /// <summary>The values the message was formatted with.</summary>
        public string[] Parameters
        {
            get { return parameters; }
        }

        /// <summary>
        /// The only response the exception dialog allows for this exception; null leaves the
        /// choice to the user.
        /// </summary>
        protected virtual Response? FixedResponse
        {
            get { return null; }
        }

        /// <summary>The fixed response, for the exception dialog.</summary>
        internal Response? DialogResponse
        {
            get { return FixedResponse; }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("Parameters", parameters, typeof(string[]));
        }

        private static string Format(string message, string[] parameters)
        {
            if (message == null || parameters == null || parameters.Length == 0)
                return message;
            return string.Format(message, parameters);
        }
    }

    /// <summary>
    /// Thrown when the user cancels an operation; command handlers treat it as handled.
    /// </summary>
    [Serializable]
    public class OperationCanceledException : RenritorException
    {
        public OperationCanceledException()
        {
        }

        public OperationCanceledException(string message)
            : base(message)
        {
        }

        protected OperationCanceledException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}

namespace Renritor.Exception
{
    /// <summary>An error of the product's data and system layer, shown to the user with its message.</summary>
    [System.Serializable]
    public class TBException : RenritorException
    {
        public TBException(string message)
            : base(message)
        {
        }

        /// <summary>An error of a statement the product ran for <paramref name="caller"/>.</summary>
        public TBException(string message, TBExceptionCaller caller, string commandText)
            : base(message)
        {
            Caller = caller;
            CommandText = commandText;
        }

        /// <summary>Where the error arose; None where not told.</summary>
        public TBExceptionCaller Caller { get; private set; }

        /// <summary>The statement that failed; null where none.</summary>
        public string CommandText { get; private set; }

        protected TBException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }
}

namespace Renritor.Exception
{
    /// <summary>The places a <see cref="TBException"/> comes from that callers tell apart.</summary>
    public enum TBExceptionCaller
    {
        None,
        TBPositionFinderEntry_ExecuteSequentialSearch
    }
}
