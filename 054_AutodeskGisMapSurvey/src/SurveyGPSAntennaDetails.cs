/*
 * Wraps one row of the GPS antenna details table so callers read and write its columns through
 * typed properties, while SetNull and IsNull work on columns by name. Save hands a changed row to
 * the SurveyUpdateManager kept in the row's DataSet, which batches it for a later update.
 */
using System;
using Autodesk.Gis.Map.Survey.Resources;
using System.Data;


namespace Autodesk.Gis.Map.Survey
{
	/// <summary>
	/// Wraps a data row from the GPS antenna details table.
	/// </summary>
	public class SurveyGPSAntennaDetails
	{
         SurveyDB.GPSAntennaDetailsRow _gpsDetailsRow;
		
		 internal SurveyGPSAntennaDetails()
		 {
			    _gpsDetailsRow=null;
		 }

		/// <summary>
		/// Keeps pt itself rather than a copy, so every change made through this object lands in
		/// that row and in its table.
		/// </summary>
		internal SurveyGPSAntennaDetails(SurveyDB.GPSAntennaDetailsRow pt)
		 {
			 _gpsDetailsRow=pt;
		 }

		internal SurveyDB.GPSAntennaDetailsRow Data
		{
			get {return _gpsDetailsRow;}
		}
		public void SetNull(String name)
		{
			// For a row in an Unchanged state this moves it to Modified, so a later Save no longer
			// skips it.
			_gpsDetailsRow[name] = System.DBNull.Value;
		}
		/// <summary>
		/// Rejects only null or empty input, e.g. "" throws with OriginalId named in the message;
		/// it does not search the table for another row with the same value.
		/// </summary>
		public void CheckKeyValue(String value)
		{
            if (value == null || value.Length ==0)
            {
                throw new Exception(
                    String.Format(
                        LocalizedStrings.GetString("ExcValueIsEmpty"), "OriginalId"));
            }
		}
		/// <summary>
		/// Added, Modified and Deleted rows all go on to the manager; when the DataSet holds no
		/// SurveyUpdateManager under DS_KEY_NAME, the method ends without effect and the edits stay
		/// only in memory.
		/// </summary>
		public void Save()
		{
			// if it is in unchanged state do not do anything and return
			if (this._gpsDetailsRow.RowState == DataRowState.Unchanged)
				return;
			// Retrieve the associated data set with the refrenced row
			DataSet ds = _gpsDetailsRow.Table.DataSet;
			// Retrieve the Survey Update Manager object if available
			Object obj = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
			// if it is a SurveyUpdateManager
			if (obj is SurveyUpdateManager)
			{
				SurveyUpdateManager sum = (SurveyUpdateManager)obj;
				// Form a batch of changes to be updated later
				sum.SaveRow(_gpsDetailsRow);
			}
		}


		/// <summary>
		/// Tests the column by name, so callers can check for DBNull before reading the matching
		/// typed property.
		/// </summary>
		public bool IsNull(String propName)
		{
			return _gpsDetailsRow.IsNull(propName);
		}





        public Int64 SurveyId
        {
            get
            {
                return _gpsDetailsRow.SurveyId;
            }
            set
            {
                _gpsDetailsRow.SurveyId = value;
            }
        }

        public String SerialNumber
        {
            get
            {
                return _gpsDetailsRow.SerialNumber;
            }
            set
            {
                _gpsDetailsRow.SerialNumber = value;
            }
        }

        public Double OrthometricHeight
        {
            get
            {
                return _gpsDetailsRow.OrthometricHeight;
            }
            set
            {
                _gpsDetailsRow.OrthometricHeight = value;
            }
        }

    

        public String OriginalId
        {
            get
            {
                return _gpsDetailsRow.OriginalId;
            }
            set
            {
                _gpsDetailsRow.OriginalId = value;
            }
        }

        public String Model
        {
            get
            {
                return _gpsDetailsRow.Model;
            }
            set
            {
                _gpsDetailsRow.Model = value;
            }
        }

        public String Manufacturer
        {
            get
            {
                return _gpsDetailsRow.Manufacturer;
            }
            set
            {
                _gpsDetailsRow.Manufacturer = value;
            }
        }
     

        public Double Longitude
        {
            get
            {
                return _gpsDetailsRow.Longitude;
            }
            set
            {
                _gpsDetailsRow.Longitude = value;
            }
        }

        public Double Latitude
        {
            get
            {
                return _gpsDetailsRow.Latitude;
            }
            set
            {
                _gpsDetailsRow.Latitude = value;
            }
        }




        public Double EllipsiodalHeight
        {
            get
            {
                return _gpsDetailsRow.EllipsiodalHeight;
            }
            set
            {
                _gpsDetailsRow.EllipsiodalHeight = value;
            }
        }

        public Double Altitude
        {
            get
            {
                return _gpsDetailsRow.Altitude;
            }
            set
            {
                _gpsDetailsRow.Altitude = value;
            }
        }




		public Int64 ProjectId
		{
			get
			{
				return _gpsDetailsRow.ProjectId;
			}
			set
			{
				_gpsDetailsRow.ProjectId = value;
			}
		}

		public Int64 ObjectId
		{
			get
			{
				return _gpsDetailsRow.ObjectId;
			}
			// Only code in this assembly can assign the id.
			internal set
			{
				_gpsDetailsRow.ObjectId = value;
			}
		}
	}
}
