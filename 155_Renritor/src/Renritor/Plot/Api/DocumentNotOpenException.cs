namespace Renritor.Plot.Api
{
    /// <summary>
    /// The known exceptions for the <see cref="PltDocument"/> consturctors
    /// </summary>
    public class DocumentNotOpenException : PlotRuntimeException
    {
        /// <summary>
        /// The usual overload
        /// </summary>
        /// <param name="message">The exception message</param>
        public DocumentNotOpenException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Default ctor overload
        /// </summary>
        public DocumentNotOpenException()
            : base()
        {

        }
    }

}
