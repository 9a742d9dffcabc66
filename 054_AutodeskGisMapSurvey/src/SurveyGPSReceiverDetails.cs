using System;
using System.Data;

namespace Autodesk.Gis.Map.Survey
{
	/// <summary>
	/// Wraps one GPSReceiverDetailsRow and passes every property straight through to it. The same
	/// null-row and DBNull rules apply as for SurveyUnits.
	/// </summary>
	public class SurveyGPSReceiverDetails
	{
        private SurveyDB.GPSReceiverDetailsRow _gpsDetailsRow;

        public bool IsNull(string propName)
		{
            return _gpsDetailsRow.IsNull(propName);
		}

        /// <summary>
        /// A property used to get and set the survey ID.
        /// </summary>
        [SurveyProperty()]
        public Int64 SurveyId
		{
			get{return _gpsDetailsRow.SurveyId;}
            set { _gpsDetailsRow.SurveyId = value; }
        }

        /// <summary>
        /// A property used to get and set the serial number.
        /// Sample use:<br/>
        /// <code>
        /// receiverDetail.SerialNumber ="10001548265";
        /// </code>
        /// </summary>
        [SurveyProperty()]
        public string SerialNumber
		{
			get{return _gpsDetailsRow.SerialNumber;}
            set { _gpsDetailsRow.SerialNumber = value; }
        }

        /// <summary>
        /// A property used to get and set the original ID.
        /// </summary>
        [SurveyProperty()]
        public string OriginalId
		{
			get{return _gpsDetailsRow.OriginalId;}
            set { _gpsDetailsRow.OriginalId = value; }
        }

        /// <summary>
        /// A property used to get and set the model.
        /// </summary>
        [SurveyProperty()]
        public string Model
		{
			get{return _gpsDetailsRow.Model;}
            set { _gpsDetailsRow.Model = value; }
        }

        /// <summary>
        /// A property used to get and set the manufacturer.
        /// </summary>
        [SurveyProperty()]
        public string Manufacturer
		{
			get{return _gpsDetailsRow.Manufacturer;}
            set { _gpsDetailsRow.Manufacturer = value; }
        }

        /// <summary>
        /// A property used to get and set the project ID.
        /// </summary>
        [SurveyProperty()]
        public Int64 ProjectId
		{
			get{return _gpsDetailsRow.ProjectId;}
            set { _gpsDetailsRow.ProjectId = value; }
        }

        /// <summary>
        /// A property used to get and set the object ID.
        /// </summary>
        [SurveyProperty()]
        public Int64 ObjectId
		{
			get{return _gpsDetailsRow.ObjectId;}
            // Only the assembly may assign ObjectId, because it identifies the row.
            internal set { _gpsDetailsRow.ObjectId = value; }
        }


        internal SurveyGPSReceiverDetails() { _gpsDetailsRow = null; }
        internal SurveyGPSReceiverDetails(SurveyDB.GPSReceiverDetailsRow pt) { _gpsDetailsRow = pt; }
        internal SurveyDB.GPSReceiverDetailsRow Data { get { return _gpsDetailsRow; } }

        public void SetNull(string name)
        {
            _gpsDetailsRow[name] = DBNull.Value;
        }

        /// <summary>
        /// Rejects both null and "". The message always names OriginalId.
        /// </summary>
        public void CheckKeyValue(string value)
        {
            if (value == null || value.Length == 0)
            {
                throw (new Exception( string.Format(Resources.LocalizedStrings.GetString("ExcValueIsEmpty"),   "OriginalId" )     ));
            }
        }

        public void Save() 
		{
            // An unchanged row is not sent to the store.
            if (this._gpsDetailsRow.RowState == DataRowState.Unchanged)
                return;
            DataSet ds = this._gpsDetailsRow.Table.DataSet;
            // Without a SurveyUpdateManager attached to the DataSet, the save is a silent no-op.
            object updateManager = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
            if (updateManager is SurveyUpdateManager)
                ((SurveyUpdateManager)updateManager).SaveRow(this._gpsDetailsRow);
        }
	}
}
