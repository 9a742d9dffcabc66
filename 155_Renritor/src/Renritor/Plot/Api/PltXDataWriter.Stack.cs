/*
 * Builds a plot object's extended data: after a reset, the header puts the application name first,
 * and each AddValue appends a name and a value as two strings, which PltXDataReader reads in pairs
 * after that first entry.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    public partial class PltXDataWriter
    {
        /// <summary>
        /// The application name the plot's extended data is kept under; it is registered in the
        /// object's drawing when the header is written.
        /// </summary>
        internal const string XDataApplicationName = "ADSK_RENRITOR_PLOT";

        public void AddValue(String parameterName, String parameterValue)
        {
            if (null == parameterName)
            {
                throw new ArgumentNullException("parameterName");
            }
            if (0 == parameterName.Length)
            {
                throw new ArgumentException("Parameter must not be an empty string", "parameterName");
            }
            m_xdataStack.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, parameterName));
            // A null value becomes an empty string, so the entry is still written and the reader's
            // pairs stay aligned.
            m_xdataStack.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, parameterValue ?? String.Empty));
        }

        private void ResetXDataStack()
        {
            m_xdataStack = new ResultBuffer();
        }

        private void AddXDataHeader()
        {
            // The given database comes first, else the object's own; registration is skipped where
            // neither gives one.
            Database database = m_database ?? m_dbObject.Database;
            if (null != database)
            {
                PltXDataReader.RegisterApplication(database);
            }
            m_xdataStack.Add(new TypedValue((int)DxfCode.ExtendedDataRegAppName, XDataApplicationName));
        }
    }
}
