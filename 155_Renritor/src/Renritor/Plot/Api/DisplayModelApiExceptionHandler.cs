using Renritor.ImportExport.Exceptions;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// This is an exception handler for exceptions that are raised by classes of the
    /// display model API.
    /// </summary>
    public class DisplayModelApiExceptionHandler : ExceptionHandlerBase
    {

        //Singleton
        private static DisplayModelApiExceptionHandler instance = new DisplayModelApiExceptionHandler();

        /// <summary>
        /// Get an exception that handles exceptions raised by the display model API
        /// </summary>
        /// <param name="newInstances">False, if a static instance should be used. True,
        /// if a new instance should be generated.</param>
        /// <returns>The handler for display model API exceptions</returns>
        public static IExceptionHandler GetHandler(bool newInstances)
        {
            // True returns a fresh handler that shares nothing with the static one. The plot API
            // handler uses this so that it owns its own chain members.
            if (newInstances)
            {
                return new DisplayModelApiExceptionHandler();
            }
            
            // False, or the parameterless overload, always returns the one static instance. Every
            // caller then shares that instance and any chain added to it.
            return DisplayModelApiExceptionHandler.instance;
        }

        /// <summary>
        /// Get an exception that handles exceptions raised by the display model API
        /// </summary>
        /// <returns>The handler for display model API exceptions</returns>
        public static IExceptionHandler GetHandler()
        {
            return DisplayModelApiExceptionHandler.instance;
        }

        /// <summary>
        /// Private constructor
        /// </summary>
        private DisplayModelApiExceptionHandler()
            : base(false)
        {
            // nothing to do
        }       
    }
}
