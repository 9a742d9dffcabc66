using System;
using System.Globalization;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    using Exception = System.Exception;
    /// <summary>
    ///     Reads plt-related XData from some <code>DBObject</code>
    /// </summary>
    public partial class PltXDataReader
    {
        /// <summary>
        ///     Maps the parameter names to their string values for easier access
        /// </summary>
        private Dictionary<string, string> m_parameterNameToValueMap;
        /// <summary>
        ///     Indicates this object has been constructed for a Renritor plt makup
        /// </summary>
        private Boolean m_isTbPlot;

        /// <summary>
        /// Initializes a new reader by reading the given Xdata from the given DBObject
        /// </summary>
        /// <param name="database">
        /// The database in which to read the given db object
        /// </param>
        /// <param name="dbObject">
        /// Obtains the Xdata stack to analyze
        /// </param>
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public PltXDataReader(Database database, DBObject dbObject)
        {
            // The database is checked first, so when both arguments are null the exception names
            // "database".
            if (null == database)
                throw new ArgumentNullException("database");
            if (null == dbObject)
                throw new ArgumentNullException("dbObject");

            // Use the given database to parse the Xdata
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                try
                {
                    ObjectId dbObjectId = dbObject.ObjectId;
                    // The object is reopened by its id in this reader's own transaction, so the
                    // dbObject instance passed in is only used for its ObjectId.
                    DBObject obj = transaction.GetObject(dbObjectId, OpenMode.ForRead);
                    this.ParseXData(obj);
                    transaction.Commit();
                }
                catch (Exception)
                {
                    // The exception is rethrown unchanged; leaving the using block disposes the
                    // uncommitted transaction.
                    throw;
                }
            }
        }

        /// <summary>
        ///     Ctor that parses the xdata of the given object (without owning a transaction)
        /// </summary>
        /// <param name="dbObject">
        ///     Required. The object to analyze for plot-related xdata.
        /// </param>
        public PltXDataReader(DBObject dbObject)
        {
            // No null check is made here, so the behaviour on a null object depends on ParseXData.
            this.ParseXData(dbObject);
        }

        /// <summary>
        ///     Tries to get the string value of a parameter
        /// </summary>
        /// <param name="parameterName">
        ///     Obtains the Xdata parameterName
        /// </param>
        /// <param name="stringValue">
        ///     Receives the string value of the parameter named parameterName if the attempt is successful
        /// </param>
        /// <returns>
        ///     Indicates whether the attempt to get the parameter value was successful
        /// </returns>
        public Boolean TryGetString(String parameterName, ref String stringValue)
        {
            if (null == parameterName)
            {
                throw new ArgumentNullException("parameterName");
            }
            // An empty name is rejected with an exception instead of just returning false.
            if (0 == parameterName.Length)
            {
                throw new ArgumentException("Parameter must not be an empty string", "parameterName");
            }
            Boolean succ = m_parameterNameToValueMap.TryGetValue(parameterName, out stringValue);
            return succ;
        }

        /// <summary>
        ///     Tries to get the long value of a parameter
        /// </summary>
        /// <param name="parameterName">
        ///     Obtains the Xdata parameterName
        /// </param>
        /// <param name="longValue">
        ///     Receives the long value of the parameter named parameterName if the attempt is successful
        /// </param>
        /// <returns>
        ///     Indicates whether the attempt to get the parameter value was successful
        /// </returns>
        public Boolean TryGetLong(String parameterName, ref long longValue)
        {
            Boolean gotIt;
            String s = null;
            // longValue is set to Int64.MinValue before the lookup, so it holds that value
            // whenever the name is missing. If parsing fails, TryParse sets it to 0 instead.
            longValue = Int64.MinValue;
            if (!TryGetString(parameterName, ref s))
            {
                gotIt = false;
            }
            else
            {
                // The parse uses the invariant culture and integer style, matching the format
                // PltXDataWriter produces.
                gotIt = Int64.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out longValue);
            }

            return gotIt;
        }

        /// <summary>
        ///     Indicates whether an acceptable Renritor-Plot-Xdata-stack could be found
        /// </summary>
        public Boolean IsTbPlot
        {
            get
            {
                Boolean isTbPlot = this.m_isTbPlot;
                return isTbPlot;
            }
        }
        #region Marked for removal

        /// <summary>
        ///     Returns the content of parameter as a string
        /// </summary>
        /// <remarks>
        ///     Kept for compatibility reasons - should be avoided - use TryGetString() instead
        /// </remarks>
        /// <param name="parameterName">
        ///     Parameter name
        /// </param>
        /// <returns>
        ///     Parameter string value
        /// </returns>
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public String GetParameter(String parameterName)
        {
            // Unlike TryGetString, a null or empty name gives null here instead of an exception.
            if (String.IsNullOrEmpty(parameterName))
            {
                return null;
            }
            String value = null;
            if (TryGetString(parameterName, ref value))
            {
                return value;
            }
            else
            {
                return null;
            }
        }

        #endregion
    }
}
