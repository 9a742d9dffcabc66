using System;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// PlotterNotFoundException - distinct class of exception referenced within implementation code and from external
    /// code (like batch plot dailogue) - the printer or plot configuration is not known to us...
    /// </summary>
    public partial class PlotterNotFoundException : PlotDataInvalidException
    {
        /// <summary>
        /// The standard ctor specifying the printer name being searched for
        /// but not found.
        /// </summary>
        /// <param name="plotterName">The printer's name</param>
        public PlotterNotFoundException(string plotterName)
            : base(string.Format("The printer '{0}' couldn't be found", plotterName))
        {
            // A null name is stored as an empty string, so PlotterName is never null. The message
            // formatted above shows an empty name as ''.
            m_PrinterName = (null == plotterName) ? string.Empty : plotterName;
            // This constructor never sets the base name, so it is always empty here.
            m_PlotBaseName = string.Empty;
        }


        /// <summary>
        /// The default ctor... we use the usual implementation as we don't swallow any of the underlying
        /// exceptions in our ctor...
        /// </summary>
        [Obsolete("Don\'t use this ctor directly - use PlotterNotFoundException(*) instead", true)]
        public PlotterNotFoundException()
        {
            // The constructor is marked obsolete as an error, so code cannot call it; the fields
            // are still set to empty strings so they are never null.
            m_PrinterName = string.Empty;
            m_PlotBaseName = string.Empty;
        }


        /// <summary>
        /// Get access to the printer name
        /// </summary>
        public string PlotterName
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return m_PrinterName;
            }
        }

        /// <summary>
        /// Get access to the plot base name - i.e. the "complete" name as it is handled by the AutoCAD
        /// plot system.
        /// </summary>
        public string PlotBaseName
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return m_PlotBaseName;
            }
        }

        private string m_PrinterName;
        private string m_PlotBaseName;
    }

    /// <summary>
    /// The known exceptions for the <see cref="PltDocument"/> consturctors
    /// </summary>
    public class DocumentNotUnselectableException : PlotRuntimeException
    {
        /// <summary>
        /// The usual overload
        /// </summary>
        /// <param name="message">The exception message</param>
        public DocumentNotUnselectableException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Default ctor overload
        /// </summary>
        public DocumentNotUnselectableException()
            : base()
        {

        }
    }

}
