using System;
using System.Runtime.Serialization;
using Renritor.Exception;
using System.Globalization;

namespace Renritor.Web.App.URLInvoking
{
    /// <summary>
    /// Serializable so the error can cross process boundaries; deserialization reaches the private
    /// constructor through the runtime. The overloads taking parameters run the message through
    /// String.Format with the current culture, so a placeholder index beyond the parameters given
    /// throws FormatException while the error is being built, and literal braces must be doubled.
    /// The overloads without parameters keep the message unchanged.
    /// </summary>
    [Serializable]
    public class URLInvokingException : RenritorException
    {
        #region Constructors

        /// <summary>
        /// The special constructor is used by the serialization to do a full deep
        /// copy of your exception.
        /// </summary>
        private URLInvokingException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        { }

        /// <summary>
        /// Constructor which takes only a simple "message text string".     
        /// For examples: resource strings
        /// </summary>
        public URLInvokingException(string message)
            : base(message)
        { }

        /// <summary>
        /// Constructor which takes a format string and some parameters.   
        /// This format string is used for resoruce string with parameters
        /// </summary>
        public URLInvokingException(string message, params string[] parameters) 
            : base(String.Format(CultureInfo.CurrentCulture, message, parameters))
        { }

        /// <summary>
        /// Constructor which takes a simple "message text string" and an inner exception as well.
        /// This constructor is usually called in a try {} catch {} block.
        /// The inner exceptions is used when you would like to have a higher level 
        /// 'containing' exception with an inner exception to be the real problem.
        /// </summary>
        public URLInvokingException(string message, System.Exception innerException)
            :base(message, innerException)
        { }

        /// <summary>
        /// Constructor which takes a format string and some parameters and an inner exception as well.   
        /// This format string is used for resoruce string with parameters
        /// </summary>
        public URLInvokingException(string message, System.Exception innerException, params string[] parameters)
            : base(String.Format(CultureInfo.CurrentCulture, message, parameters), innerException)
        { }
        #endregion
    }
}
