using System;
using System.Text;
using Renritor.Display.DisplayModelManagement;
using Renritor.ImportExport.Exceptions;

namespace Renritor.Plot.Api
{
    using Exception = System.Exception;

    /// <summary>
    /// This is an exception handler for exceptions that are raised by classes of the
    /// display model API.
    /// </summary>
    public class DisplayModelResourceExceptionHandler : ExceptionHandlerBase
    {
        //Singleton
        private static DisplayModelResourceExceptionHandler instance = 
            new DisplayModelResourceExceptionHandler();

        /// <summary>
        /// Get an exception that handles exceptions raised by the display model API
        /// </summary>
        /// <param name="newInstances">False, if a static instance should be used. True,
        /// if a new instance should be generated.</param>
        /// <returns>The handler for display model API exceptions</returns>
        public static IExceptionHandler GetHandler(bool newInstances)
        {
            // True returns a fresh, unshared handler. False returns the static singleton created
            // when the class is first initialised.
            if (newInstances)
            {
                return new DisplayModelResourceExceptionHandler();
            }

            return DisplayModelResourceExceptionHandler.instance;
        }

        /// <summary>
        /// Get an exception that handles exceptions raised by the display model API
        /// </summary>
        /// <returns>The handler for display model API exceptions</returns>
        public static IExceptionHandler GetHandler()
        {
            return DisplayModelResourceExceptionHandler.instance;
        }

        /// <summary>
        /// Private constructor
        /// </summary>
        private DisplayModelResourceExceptionHandler()
            : base(false)
        {
            // nothing to do
        }       

        #region Member functions
        /// <summary>
        /// This method is used to determine how to handle an exception
        /// <remarks>
        /// This method verifies the type of exception and builds an error message
        /// </remarks>
        /// </summary>
        /// <param name="sysEx">The exception</param>
        /// <returns>Whether the exception has been handled or needs further processing</returns>
        protected override bool HandleDerived(Exception sysEx)
        {
            string msg = null;
            Type tp = null;

            // A null exception is a caller error, so it throws here instead of returning false to
            // the chain.
            if (null == sysEx)
            {
                throw new ArgumentNullException("sysEx");
            }

            // Only DisplayModelException and its subtypes are handled here. Anything else returns
            // false so the next handler in the chain can try it.
            DisplayModelException dmEx = sysEx as DisplayModelException ;

            // Identify exception thrown by API algorithm
            if (null != dmEx)
            {
                // Types are compared exactly, not with "is". A subclass of one of the types below
                // gets the generic "unable to process" message, not its parent's message.
                tp = sysEx.GetType();

                if (tp == typeof(DisplayModelPathTooLongException))
                {
                    msg = PltResources.Instance.GetString("error_pathOfDisplayModelTooLong");
                }
                else if (tp == typeof(ResourceDoesNotExistException))
                {
                    msg = PltResources.Instance.GetString("error_DisplayModelResourceDoesNotExist");
                }
                else if (tp == typeof(ResourceExistsException))
                {
                    // ResourceExistsException deliberately gets the same generic text as the
                    // fallback branch.
                    msg = PltResources.Instance.GetString("error_DisplayModelUnableToProcess");
                }
                else if (tp == typeof(ResourceInvalidException))
                {
                    msg = PltResources.Instance.GetString("error_DisplayModelResourceInvalid");
                }
                else if (tp == typeof(ValidationException))
                {
                    // Validation failures and invalid resources are shown to the user as the same
                    // message.
                    msg = PltResources.Instance.GetString("error_DisplayModelResourceInvalid");
                }

                else
                {
                    msg = PltResources.Instance.GetString("error_DisplayModelUnableToProcess");
                }

                // Every message here is a format string that receives ResourceId as {0}. A
                // resource string without {0} simply drops the id; one using {1} or higher makes
                // string.Format throw.
                base.ShowError(string.Format(msg, dmEx.ResourceId));
                // Once a message is shown the exception counts as handled, so the rest of the
                // chain never sees it.
                return true; // exception handled
            }

            return false;    // exception not handled, pass this on
        }
        #endregion Member functions



    }
}
