using System;
using System.Collections.Generic;
using Renritor.Plot.Api;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// The known exceptions for the <see cref="PltPaper"/> consturctors
    /// </summary>
    public class PaperNotFoundException: PlotDataInvalidException
    {
        /// <summary>
        /// The usual overload
        /// </summary>
        /// <param name="message">The exception message</param>
        public PaperNotFoundException(string message): base(message)
        {
        }

        /// <summary>
        /// Default ctor overload
        /// </summary>
        public PaperNotFoundException(): base()
        {

        }
    }

    /// <summary>
    /// The known exceptions for the <see cref="PltPaper"/> consturctors
    /// </summary>
    public class PaperNotSupportedException : PlotProcessException
    {
        /// <summary>
        /// The usual overload
        /// </summary>
        /// <param name="message">The exception message</param>
        public PaperNotSupportedException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Default ctor overload
        /// </summary>
        public PaperNotSupportedException()
            : base()
        {

        }
    }

}

namespace Renritor.Plot.Api
{
    /// <summary>
    /// Compares two paper objects - compares the local paper name
    /// </summary>
    public class PltPaperLocalNameComparer : IComparer<PltPaper>
    {

        /// <summary>
        /// The singleton
        /// </summary>
        private static PltPaperLocalNameComparer sm_Instance = new PltPaperLocalNameComparer();

        /// <summary>
        /// Access to the singleton
        /// </summary>
        public static PltPaperLocalNameComparer Instance
        {
            // A single shared instance is used; the class holds no state, so sharing it is enough.
            get { return PltPaperLocalNameComparer.sm_Instance; }
        }

        #region IComparer<PltPaper> Members

        /// <summary>
        /// Compares two paper objects
        /// </summary>
        /// <param name="paperA"></param>
        /// <param name="paperB"></param>
        /// <returns></returns>
        public virtual int Compare(PltPaper paperA, PltPaper paperB)
        {
            // If either paper is null, -1 is returned regardless of the argument order, so the
            // order is not consistent when null entries are sorted.
            if ((null == paperA) || (null == paperB))
                return -1;

            // The comparison uses the culture-aware string CompareTo. LocalPapername must not be
            // null on paperA, or this call throws.
            return paperA.LocalPapername.CompareTo(paperB.LocalPapername);
        }

        #endregion
    }

}
