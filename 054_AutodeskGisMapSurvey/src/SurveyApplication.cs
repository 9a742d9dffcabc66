/*
 * Wraps one application row of the survey data set and passes each property straight to the typed
 * row. Edits stay in the row until Save hands it to the update manager stored in the data set's
 * extended properties.
 */
using System;
using System.Data;

using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey
{   
    public class SurveyApplication
    {
        private SurveyDB.ApplicationRow _appRow;

        #region Constructors
        /// <summary>
        /// Creates a SurveyApplication object that is not added to the object table.
        /// </summary>
        internal SurveyApplication()
        {
            // No row is attached, so Data returns null.
            _appRow = null;
        }

        internal SurveyApplication(SurveyDB.ApplicationRow pt)
        {
            _appRow = pt;
        }
        #endregion

        internal SurveyDB.ApplicationRow Data
        { 
            get{ return _appRow;}
        }

        /// <summary>
        /// Writes DBNull to the named column; IsNull reads the same column by name.
        /// </summary>
        public void SetNull(string name)
        {
            _appRow[name] = DBNull.Value;
        }

        /// <summary>
        /// Checks only the value passed in, not the row: null or empty throws with the Name field
        /// in the message, while whitespace passes.
        /// </summary>
        public void CheckKeyValue(string value)
        {
            if (value == null || value.Length == 0)
            {
                throw new Exception(string.Format(LocalizedStrings.GetString("ExcValueIsEmpty"), "Name"));
            }
        }

        public void Save()
        {
            // Rows still Unchanged, such as ones just loaded and accepted, need no write and
            // return early.
            if (_appRow.RowState == DataRowState.Unchanged)
                return;

            DataSet ds = _appRow.Table.DataSet;
            object dmObj = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
            // If the data set has no SurveyUpdateManager under that key, Save returns without
            // writing or reporting anything.
            if (dmObj is SurveyUpdateManager)
            {
                SurveyUpdateManager updateManager =	(SurveyUpdateManager)dmObj;
                updateManager.SaveRow(_appRow);
            }
        }

        public bool IsNull(string propName)
        {
            return _appRow.IsNull(propName);
        }

        public string VersionInfo
        {
            get {return _appRow.VersionInfo;}
            set { _appRow.VersionInfo = value; }
        }
        public DateTime TimeStamp
        {
            get {return _appRow.TimeStamp;}
            set { _appRow.TimeStamp = value; }
        }
        public string Name
        {
            get {return _appRow.Name;}
            set { _appRow.Name = value; }
        }
        public string ManufacturerUrl
        {
            get {return _appRow.ManufacturerUrl;}
            set { _appRow.ManufacturerUrl = value; }
        }
        public string Manufacturer
        {
            get {return _appRow.Manufacturer;}
            set { _appRow.Manufacturer = value; }
        }
        public string Description
        {
            get {return _appRow.Description;}
            set { _appRow.Description = value; }
        }
        public long ProjectId
        {
            get {return _appRow.ProjectId;}
            set { _appRow.ProjectId = value; }
        }
        public long ObjectId
        {
            get {return _appRow.ObjectId;}
            // The object id can be set only inside this assembly.
            internal set { _appRow.ObjectId = value; }
        }
    }     
}
