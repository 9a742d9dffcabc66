using System;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    ///  This exception is thrown when an export-defined error occurs.
    /// </summary>
    [Serializable]
    public class ExportException : Exception
    {
        /// <summary>
        ///  Gets the assembly that called the exception object.
        /// </summary>
        public string CallingAssembly { get; private set; }

        /// <summary>
        ///  Gets or sets the reason for the exception.
        /// </summary>
        public ExportErrorReason ErrorReason { get; set; }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportException"/> class.
        /// </summary>
        public ExportException() : base()
        {
            // Every constructor ends with Initialize, or with reading the stored value back, so that
            // CallingAssembly is always filled in.
            ErrorReason = ExportErrorReason.Unknown;
            Initialize();
        }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportException"/> class.
        /// </summary>
        /// <param name="message">message in which the exception is thrown</param>
        public ExportException(string message) : base(message)
        {
            ErrorReason = ExportErrorReason.Unknown;
            Initialize();
        }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportException"/> class.
        /// </summary>
        /// <param name="message">message in which the exception is thrown</param>
        /// <param name="innerException">inner exception that caused the current exception</param>
        public ExportException(string message, Exception innerException) : base(message, innerException)
        {
            ErrorReason = ExportErrorReason.Unknown;
            Initialize();
        }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportException"/> class.
        /// </summary>
        /// <param name="info">serialized object being thrown</param>
        /// <param name="context">information about the serialized object being thrown</param>
        protected ExportException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // The reason is read back when present; otherwise it stays Unknown. The stored calling
            // assembly is read back.
            ErrorReason = ExportErrorReason.Unknown;

            if (info == null)
                throw new ArgumentNullException(Localizer.Get("ExceptionErrorArgumentInfoNull"), Localizer.Get("ExceptionErrorSerializationInfoNull"));

            foreach (SerializationEntry entry in info)
                if (entry.Name == "errorReason")
                    ErrorReason = (ExportErrorReason)info.GetInt32("errorReason");
            CallingAssembly = info.GetString("callingAssembly");
        }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportException"/> class.
        /// </summary>
        /// <param name="errorReason">exception error reason</param>
        public ExportException(ExportErrorReason errorReason) : base()
        {
            ErrorReason = errorReason;
            Initialize();
        }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportException"/> class.
        /// </summary>
        /// <param name="message">message in which the exception is thrown</param>
        /// <param name="errorReason">exception error reason</param>
        public ExportException(string message, ExportErrorReason errorReason) : base(message)
        {
            ErrorReason = errorReason;
            Initialize();
        }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportException"/> class.
        /// </summary>
        /// <param name="message">message in which the exception is thrown</param>
        /// <param name="innerException">inner exception that caused the current exception</param>
        /// <param name="errorReason">exception error reason</param>
        public ExportException(string message, Exception innerException, ExportErrorReason errorReason) : base(message, innerException)
        {
            ErrorReason = errorReason;
            Initialize();
        }

        /// <summary>
        ///  Initializes a new instance of the <see cref="ExportException"/> class.
        /// </summary>
        /// <param name="info">serialized object being thrown</param>
        /// <param name="context">information about the serialized object being thrown</param>
        /// <param name="errorReason">exception error reason</param>
        protected ExportException(SerializationInfo info, StreamingContext context, ExportErrorReason errorReason) : base(info, context)
        {
            // Set to Unknown first so the property has a value if the null check below throws.
            ErrorReason = ExportErrorReason.Unknown;

            if (info == null)
                throw new ArgumentNullException(Localizer.Get("ExceptionErrorArgumentInfoNull"), Localizer.Get("ExceptionErrorSerializationInfoNull"));

            ErrorReason = errorReason;
            CallingAssembly = info.GetString("callingAssembly");
        }

        /// <summary>
        ///  Initialize the exception class by setting the calling assembly.
        /// </summary>
        private void Initialize()
        {
            try
            {
                // The first frame outside this class is the code that created the exception.
                foreach (StackFrame frame in new StackTrace().GetFrames())
                    if (frame.GetMethod().DeclaringType != typeof(ExportException))
                    {
                        CallingAssembly = frame.GetMethod().DeclaringType.Assembly.FullName;
                        break;
                    }
            }
            catch (System.Security.SecurityException)
            {   //  not authorized to access the calling assembly information
                // A permission failure is reported as a localized text instead of an assembly
                // name, so building the exception never fails here.
                CallingAssembly = Localizer.Get("ExceptionErrorPermissionDenied");
            }
            catch
            {   //  not authorized to access the information, or otherwise unknown error accessing info
                CallingAssembly = Localizer.Get("ExceptionErrorInformationAccess");
            }
        }

        /// <summary>
        ///  Creates and returns a string representation of the current exception.
        /// </summary>
        /// <returns>string representation of the current exception</returns>
        public override string ToString()
        {
            StringBuilder message = new StringBuilder(128);
            message.Append(base.ToString());
            // The reason and assembly lines are only added when the base text is not empty.
            if (message.Length > 0)
            {
                message.Append(Environment.NewLine + Environment.NewLine);
                message.Append("Exception Reason : " + ErrorReason + Environment.NewLine);
                message.Append("Assembly Name : " + CallingAssembly + Environment.NewLine);
            }
            return message.ToString();
        }

        /// <summary>
        ///  Sets the <see cref="SerializationInfo"/> applicable with this <see cref="ExportException"/> class.
        /// </summary>
        /// <param name="info">serialized object being thrown</param>
        /// <param name="context">information about the serialized object being thrown</param>
        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The calling assembly and ErrorReason are stored.
            info.AddValue("callingAssembly", CallingAssembly);
            info.AddValue("errorReason", (int)ErrorReason);
            base.GetObjectData(info, context);
        }
    }
}
