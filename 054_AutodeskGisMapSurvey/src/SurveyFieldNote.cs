/*
 * Wraps one field note row with a survey id, note text and project id, passing each property
 * straight to the typed row. Save hands a changed row to the SurveyUpdateManager found in the data
 * set's extended properties. It does nothing for an unchanged row or when no manager is attached.
 */
using System;
using System.Data;

using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey
{ 
    public class SurveyFieldNote
    {
        private SurveyDB.FieldNoteRow _fieldNoteRow;

        #region Constructors
        /// <summary>
        /// Creates a SurveyFieldNote object that is not added to the object table.
        /// </summary>
        internal SurveyFieldNote()
        {
            // Without a row, Data returns null.
            _fieldNoteRow = null;
        }

        internal SurveyFieldNote(SurveyDB.FieldNoteRow pt)
        {
            _fieldNoteRow = pt;
        }
        #endregion

        internal SurveyDB.FieldNoteRow Data
        { 
            get{ return _fieldNoteRow;}
        }

        public void SetNull(string name)
        {
            _fieldNoteRow[name] = DBNull.Value;
        }

        /// <summary>
        /// Validates only the value passed in: null or empty throws with the Note field named in
        /// the message.
        /// </summary>
        public void CheckKeyValue(string value)
        {
            if (value == null || value.Length == 0)
            {
                throw new Exception(string.Format(LocalizedStrings.GetString("ExcValueIsEmpty"), "Note"));
            }
        }

        public void Save()
        {
            // Unchanged covers rows that were just loaded, because loading accepts each row.
            if (_fieldNoteRow.RowState == DataRowState.Unchanged)
                return;

            DataSet ds = _fieldNoteRow.Table.DataSet;
            object dmObj = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
            if (dmObj is SurveyUpdateManager)
            {
                SurveyUpdateManager updateManager =	(SurveyUpdateManager)dmObj;
                updateManager.SaveRow(_fieldNoteRow);
            }
        }

        public bool IsNull(string propName)
        {
            return _fieldNoteRow.IsNull(propName);
        }

        public long SurveyId
        {
            get {return _fieldNoteRow.SurveyId;}
            set { _fieldNoteRow.SurveyId = value; }
        }
        public string Note
        {
            get {return _fieldNoteRow.Note;}
            set { _fieldNoteRow.Note = value; }
        }
        public long ProjectId
        {
            get {return _fieldNoteRow.ProjectId;}
            set { _fieldNoteRow.ProjectId = value; }
        }
        public long ObjectId
        {
            get {return _fieldNoteRow.ObjectId;}
            // The object id can be assigned only within this assembly.
            internal set { _fieldNoteRow.ObjectId = value; }
        }
    }

  
}
