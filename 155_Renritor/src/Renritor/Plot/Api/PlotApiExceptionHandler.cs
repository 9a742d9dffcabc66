/*
 * Turns plotting API exceptions into localized error messages shown through the base class's
 * ShowError. Each instance, built in the private constructor, creates its own display model API
 * and display model resource handlers and registers them with AddToHandlerChain. HandleDerived
 * looks only at PltApiException subtypes. It first picks a group by intermediate base class
 * (runtime, engine state, invalid data, process), then matches the exact runtime type to choose a
 * resource string and any values to format into it. Returning true means an error was shown; false
 * leaves the exception for other handlers. The static instance is built when the type is
 * initialized and is shared by all callers of GetHandler() and GetHandler(false).
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using Renritor.ImportExport.Exceptions;
using Renritor.Plot.Data;

namespace Renritor.Plot.Api
{
    using Exception = System.Exception;

    /// <summary>
    /// This is an exception handler for exceptions that are raised by classes of the
    /// Plotting API.
    /// </summary>
    public class PlotApiExceptionHandler : ExceptionHandlerBase
    {

        //Singleton
        private static PlotApiExceptionHandler instance = new PlotApiExceptionHandler();

        /// <summary>
        /// Get an exception that handles exceptions raised by the Renritor Plotting API
        /// </summary>
        /// <param name="newInstances">False, if a static instance should be used. True,
        /// if a new instance should be generated.</param>
        /// <returns>The handler for Renritor Plotting API exceptions</returns>
        public static IExceptionHandler GetHandler(bool newInstances)
        {
            // True gives a separate handler whose chain holds its own newly created sub-handlers;
            // false returns the shared static instance, so anything added to its chain is seen by
            // every caller.
            if (newInstances)
            {
                return new PlotApiExceptionHandler();
            }

            return PlotApiExceptionHandler.instance;
        }

        /// <summary>
        /// Get an exception that handles exceptions raised by the Renritor Plotting API
        /// </summary>
        /// <returns>The handler for Renritor Plotting API exceptions</returns>
        public static IExceptionHandler GetHandler()
        {
            // Passing false makes this overload return the same static instance as
            // GetHandler(false).
            return GetHandler(false);
        }

        /// <summary>
        /// Private constructor
        /// </summary>
        private PlotApiExceptionHandler()
            : base(false)
        {
            // The sub-handlers are created with GetHandler(true), so each PlotApiExceptionHandler
            // holds its own copies rather than the shared static instances of those classes. The
            // display model API handler is registered first and the resource handler second.
            IExceptionHandler next = null;

            // Generate an insert and register display model API exception handler
            next = Renritor.Plot.Api.DisplayModelApiExceptionHandler.GetHandler(true);
            this.AddToHandlerChain(next);

            // Generate an insert and register display model resource & bitmap resource exception handler
            next = Renritor.Plot.Api.DisplayModelResourceExceptionHandler.GetHandler(true);
            this.AddToHandlerChain(next);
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
            // These locals are used only inside the branches that cast sysEx to a specific
            // exception type.
            Type tp = null;
            MapPlaceHolderInvalidException mphEx = null;
            PlotterNotFoundException plEx = null;
            UnsupportedLengthUnitException lgEx = null;
            PlotMapAutoCadBlockHandlingException blHadEx = null;
            System.Text.StringBuilder sb = null;
            DMMapCsConfigurationException dmCsEx = null;
            string msg;
            string plotName, documentName, currentCsCode, expectedCsCode;
            documentName = currentCsCode = expectedCsCode = null;
            PlotMapDwgExportException exDwg = null;

            // A null exception is rejected with ArgumentNullException rather than being reported
            // as unhandled with false.
            if (null == sysEx)
            {
                throw new ArgumentNullException("sysEx");
            }

            // Exceptions that do not derive from PltApiException skip every branch and reach the
            // final return false.
            PltApiException plotEx = sysEx as PltApiException;

            // Identify exception thrown by API algorithm
            if (null != plotEx)
            {
                // Inside each group, types are compared with ==, so only the exact listed type
                // matches. A subclass of, for example, PaperNotFoundException would not take that
                // branch and would fall to its group's else.
                tp = sysEx.GetType();

                // The group tests use as, so they match subclasses as well. Within the runtime
                // group, an unlisted type returns false.
                if (null != (sysEx as PlotRuntimeException))
                {
                    if (tp == typeof(ApplicationNotQuiescentException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_notQuiescent"));
                    }
                    else if (tp == typeof(DocumentNotLockableException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_notLockable"));
                    }
                    else if (tp == typeof(DocumentNotOpenException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_noDocumentOpen"));
                    }
                    else if (tp == typeof(DocumentNotUnselectableException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_unselectDocument"));
                    }
                    else if (tp == typeof(PlotViewportNotChangeableException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_ViewportChangeError"));
                    }
                    else if (tp == typeof(NotInApplicationContextException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_notInAppContext"));                        
                    }
                    else if (tp == typeof(PlotMapAutoCadBlockHandlingException))
                    {
                        blHadEx = (PlotMapAutoCadBlockHandlingException)sysEx;
                        // The message is formatted with the draw order index and the plot name
                        // carried by the exception.
                        base.ShowError(string.Format(PltResources.Instance.GetString("error_mphAutoCADBlockHandling"), blHadEx.DrawOrderIndex, blHadEx.PlotName)); 
                    }
                    else
                    {
                        // An unlisted runtime exception is left unhandled so that later handlers
                        // can try it.
                        return false;   // exception not handled, pass this on
                    }
                }
                else if (null != (sysEx as PlotEngineStateException))
                {
                    if (tp == typeof(PlotEngineBussyException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_PlotEngineIsBusy"));
                    }
                    else if (tp == typeof(MustPlotToFileException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_mustPlotToFile"));
                    }
                    else if (tp == typeof(PlotConfigurationInvalidException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_genericPlotConfig"));
                    }
                    else if (tp == typeof(PlotEngineStateException))
                    {
                        // PlotEngineStateException itself, the base of this group, gets a generic
                        // engine state message. Subclasses not listed above return false.
                        base.ShowError(PltResources.Instance.GetString("error_plotEngineState"));
                    }
                    else
                    {
                        return false;   // exception not handled, pass this on
                    }
                }
                else if (null != (sysEx as PlotDataInvalidException))
                {
                    // Builds a list of the invalid parts of the map place holder from the flags in
                    // InvalidConfigType and appends one list item per part.
                    if (tp == typeof(MapPlaceHolderInvalidException))
                    {
                        mphEx = (MapPlaceHolderInvalidException) sysEx;
                        sb = new StringBuilder();

                        // Evaluate invalid config tape
                        InvalidMapPlaceHolderConfigType configEx = mphEx.InvalidConfigType;

                        // Each flag is tested by masking. For example, configEx = Geometry |
                        // ScaleTooSmall (1 | 8 = 9) yields a geometry item and a scale item, in
                        // that order.
                        if (InvalidMapPlaceHolderConfigType.Geometry ==
                            (configEx & InvalidMapPlaceHolderConfigType.Geometry))
                        {
                            sb.AppendFormat(PltResources.Instance.GetString(
                                "string_commaSeparatedListItem"), 
                                PltResources.Instance.GetString("string_geometry"));
                        }

                        if (InvalidMapPlaceHolderConfigType.InsertionPoint ==
                            (configEx & InvalidMapPlaceHolderConfigType.InsertionPoint ))
                        {
                            sb.AppendFormat(PltResources.Instance.GetString(
                                "string_commaSeparatedListItem"), 
                                PltResources.Instance.GetString("string_insertionPoint"));
                        }

                        // Scale, ScaleTooLarge and ScaleTooSmall all lead to one scale item, so
                        // the list holds at most one scale entry even when several scale flags are
                        // set.
                        if (InvalidMapPlaceHolderConfigType.Scale ==
                            (configEx & InvalidMapPlaceHolderConfigType.Scale) ||
                            InvalidMapPlaceHolderConfigType.ScaleTooLarge ==
                            (configEx & InvalidMapPlaceHolderConfigType.ScaleTooLarge) ||
                            InvalidMapPlaceHolderConfigType.ScaleTooSmall ==
                            (configEx & InvalidMapPlaceHolderConfigType.ScaleTooSmall))
                        {
                            sb.AppendFormat(PltResources.Instance.GetString(
                                "string_commaSeparatedListItem"), 
                                PltResources.Instance.GetString("string_scale"));
                        }

                        if (InvalidMapPlaceHolderConfigType.DisplayModelMap ==
                            (configEx & InvalidMapPlaceHolderConfigType.DisplayModelMap))
                        {
                            sb.AppendFormat(PltResources.Instance.GetString(
                                "string_commaSeparatedListItem"), 
                                PltResources.Instance.GetString("string_displayModelExistence"));
                        }

                        // The builder stays empty when configEx is Unknown (0). The message then
                        // falls back to the general form, which names only the plot base name.
                        if (0 == sb.Length)
                        {
                            msg = string.Format(PltResources.Instance.GetString(
                                    "error_mapPlaceHolderInvalid"),
                                    mphEx.PlotBaseName);
                        }
                        else
                        {
                            // remove trailing separator
                            sb.Remove(sb.Length - 2, 2);

                            // The specific message receives the draw order index, the plot base
                            // name and the list, after the last two characters of the list were
                            // cut above.
                            msg = string.Format(PltResources.Instance.GetString(
                                "error_mapPlaceHolderInvalidSpecific"),
                                mphEx.DrawOrderIndex, mphEx.PlotBaseName, sb.ToString());
                        }

                        base.ShowError(msg);
                    }
                    else if (tp == typeof(PaperNotFoundException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_PaperNameNotKnown"));
                    }
                    else if (tp == typeof(PlotInsertionPointInvalidException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_InsertionPointIsMissing"));
                    }
                    else if (tp == typeof(PlotScaleTooLargeException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_ScaleTooLarge"));
                    }
                    else if (tp == typeof(PlotScaleInvalidException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_ScaleIsInvalid"));
                    }
                    else if (tp == typeof(PlotStyleSheetInvalidException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_PlotStyleIsInvalid"));
                    }
                    else if (tp == typeof(PlotterNotFoundException))
                    {
                        // Cast
                        plEx = (PlotterNotFoundException) sysEx;

                        // The plotter name takes precedence over the plot base name. If both are
                        // null or empty, the generic plotter-not-found message is shown.
                        if (!string.IsNullOrEmpty(plEx.PlotterName))
                        {
                            base.ShowError(string.Format(PltResources.Instance.
                                    GetString("error_PlotterNotFoundName"), plEx.PlotterName));
                        }
                        else if (!string.IsNullOrEmpty(plEx.PlotBaseName))
                        {
                            base.ShowError(string.Format(PltResources.Instance.
                                    GetString("error_PlotterNotFoundPlot"), plEx.PlotBaseName));
                        }
                        else
                        {
                            base.ShowError(PltResources.Instance.
                                    GetString("error_PlotterNotFoundGeneric"));
                        }
                    }
                    else if (tp == typeof(UnknownSridException))
                    {
                        // The unknown SRID carried by the exception is formatted into the message.
                        base.ShowError(string.Format(PltResources.Instance.
                            GetString("error_SridNotKnown"),
                            ((UnknownSridException)sysEx).UnknownSrid));
                    }
                    else if (tp == typeof(UnsupportedLengthUnitException))
                    {
                        lgEx = (UnsupportedLengthUnitException)sysEx;

                        // Map entities get a message that also includes the entity feature id.
                        // Type.IsAssignableFrom returns false for a null EntityType, so in that
                        // case the plot message is used.
                        bool isMapContext = typeof(IPlotMap).
                            IsAssignableFrom(lgEx.EntityType);

                        long plotEntityFid = lgEx.PlotEntityFid;
                        plotName = lgEx.PlotBaseName;

                        // map specific - we dont have specific messages
                        if (isMapContext)
                        {
                            base.ShowError(string.Format(PltResources.Instance.
                                GetString("error_invalidLengthUnitForMap"), plotEntityFid, plotName));
                        }
                        else
                        {
                            base.ShowError(string.Format(PltResources.Instance.
                    GetString("error_invalidLengthUnitForPlot"), plotName));
                        }


                    }
                    else
                    {
                        // Unlike the other groups, any unlisted PlotDataInvalidException is still
                        // handled with a generic message, so this group never returns false.
                        base.ShowError(PltResources.Instance.GetString("error_plotDataInvalid"));
                    }

                }
                else if (null != (sysEx as PlotProcessException))
                {
                    if (tp == typeof(PaperNotSupportedException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_PaperNotSupported"));
                    }
                    else if (tp == typeof(PlotLayoutNotFoundException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_PaperspaceLayoutNotAvailable"));
                    }
                    else if (tp == typeof(PlotViewportNotFoundException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_ViewportNotFound"));
                    }
                    else if (tp == typeof(PlotOutputFileAccessException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_outputFileAccess"));
                    }
                    else if (tp == typeof(PlotOutputFileExistsException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_OutputFileExists"));
                    }
                    else if (tp == typeof(PlotRenderingException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_ExceptionDuringRendering"));
                    }
                    else if (tp == typeof(PlotterInvalidException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_PlotterNotUsed"));
                    }
                    else if (tp == typeof(DocumentWktUnsupportedException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_DocumentWktNotSupported"));
                    }
                    else if (tp == typeof(DMMapCsConfigurationException))
                    {
                        dmCsEx = (DMMapCsConfigurationException)sysEx;
                        documentName = dmCsEx.DmMapName;
                        currentCsCode = dmCsEx.CurrentCsCode;
                        expectedCsCode = dmCsEx.ExpectedCsCode;

                        // An empty current code is checked first, so when both codes are null or
                        // empty the empty-current message is shown.
                        if (string.IsNullOrEmpty(currentCsCode))
                        {
                            base.ShowError(string.Format(PltResources.Instance.
                                GetString("error_DmMapEmptyCsNotExpected"),
                                documentName, expectedCsCode));
                        }
                        else if (string.IsNullOrEmpty(expectedCsCode))
                        {
                            // Reached only when a current code is present but no expected code is.
                            base.ShowError(string.Format(PltResources.Instance.
                                GetString("error_DmMapEmptyCsEmptyExpected"),
                                documentName, currentCsCode));
                        }
                        else
                        {
                            // Both codes are present and differ from what was expected, so the map
                            // name and both codes are shown.
                            base.ShowError(string.Format(PltResources.Instance.
                                GetString("error_DmMapCsUnexpected"),
                                documentName, currentCsCode, expectedCsCode));
                        }
                    }
                    else if (tp == typeof(TemporaryFileAccessException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_tempFileAccessError"));
                    }
                    else if (tp == typeof(ExternalDwgNotReadableException))
                    {
                        base.ShowError(PltResources.Instance.GetString("error_externalDocNotReadable"));
                    }
                    else if (tp == typeof(PlotMapDwgExportException))
                    {
                        exDwg = (PlotMapDwgExportException)sysEx;
                        // The message names the resource id of the display model map that could
                        // not be exported.
                        base.ShowError(string.Format(
                            PltResources.Instance.GetString("error_unabledToExportToDwg"),
                            exDwg.DmMapResourceId));
                    }
                    else
                    {
                        // An unlisted process exception is left unhandled so that later handlers
                        // can try it.
                        return false;   // exception not handled, pass this on
                    }
                }
                else
                {
                    // A PltApiException outside the four groups is left for other handlers.
                    return false;   // exception not handled, pass this on
                }

                // Only branches that called ShowError reach this line; every branch that declines
                // returns false earlier.
                return true;    // exception handled!
            }

            // Reached by any exception that is not a PltApiException.
            return false;    // exception not handled, pass this on
        }
        #endregion Member functions
    }
}
