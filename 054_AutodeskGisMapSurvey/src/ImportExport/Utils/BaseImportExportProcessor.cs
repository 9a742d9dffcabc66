/*
 * Holds the settings shared by import and export processors: an error mode, a cancel handler, and
 * a writer and a reader. Subclasses supply RunProcess and the resource key for the cancel message.
 * A subclass's RunProcess can call CheckThrowOperationCancelled between steps; it throws only when
 * a cancel handler is set and reports cancellation.
 */
using System;
using System.Text;
using Autodesk.Gis.Map.Shared.AsciiImport;

namespace Autodesk.Gis.Map.Survey.ImportExport.Utils
{
    abstract class BaseImportExportProcessor: IImportExportProcessor
    {
        #region Members

        /// <summary>
        /// Defaults to true here, so a processor collects errors unless a caller sets false.
        /// </summary>
        private bool accumulateExceptions = true;
        private ICancelHandler cancelHandler = null;
        private SvObjectWriter writeHandler = null;
        private SvObjectReader readHandler = null;
        #endregion

        #region Constructors
        public BaseImportExportProcessor()
        {
        }
        #endregion

        #region IImportExportProcessor Members

        public void CheckThrowOperationCancelled()
        {
            if (IsOperationCanceled)
            {
                // The message text comes from the subclass's resource key, so each kind of
                // processor can word its cancellation in its own way.
                throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString(CancelExceptionIdResource));
            }
        }

        public abstract string CancelExceptionIdResource
        {
            get;
        }

        public bool IsOperationCanceled
        {
            get
            {
                // A null handler means the run can't be cancelled, so this is false.
                return cancelHandler != null && cancelHandler.IsOperationCanceled;
            }
        }

        public virtual bool AccumulateExceptions
        {
           get
           {
               return accumulateExceptions;
           }
           set
           {
               accumulateExceptions = value;
           }
        }

        public virtual SvObjectWriter WriteHandler
        {
           get
           {
               return writeHandler;
           }
           set
           {
               writeHandler = value;
           }
        }

        public virtual SvObjectReader ReadHandler
        {
           get
           {
               return readHandler;
           }
           set
           {
               readHandler = value;
           }
        }

        public ICancelHandler CancelHandler
        {
            get
            {
                return cancelHandler;
            }
            set
            {
                cancelHandler = value;
            }
        }


        #endregion
        public abstract bool RunProcess(string name, object objToProcess, System.Collections.ArrayList exceptionsList);

    }

}
