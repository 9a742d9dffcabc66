using System;
using System.Data;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey
{
	/// <summary>
	/// Thin wrapper over one InstrumentDetailsRow. Every property reads and writes the row
	/// directly, so changes are visible to anything else holding the same row and are only
	/// persisted by Save.
	/// </summary>
	public class SurveyInstrumentDetails
	{
		#region --- Fields
		#region --- Members
		/// <summary>
		/// Null when built with the parameterless constructor; every member except Data then throws
		/// a NullReferenceException until a row is supplied.
		/// </summary>
		SurveyDB.InstrumentDetailsRow _instrumentRow;
		#endregion --- Members
		#endregion --- Fields

		#region --- Public Functions
		/// <summary>
		/// This function checks the null status of the delivered parameter
		/// </summary>
		/// <param name="propName"></param>
		/// <returns></returns>
		public bool IsNull(String propName)
		{
			// propName must be a column name of the InstrumentDetails table; an unknown name makes
			// the DataRow indexer throw.
			return _instrumentRow.IsNull(propName);
		}

		#region  --- Properties

		/// <summary>
		/// This returns the zenith angle precision of the instrument
		/// </summary>
		public double ZenithAnglePrecision
		{
			// Typed DataSet getters throw a StrongTypingException when the column holds DBNull, so
			// call IsNull first for columns that may be empty.
			get { return this._instrumentRow.ZenithAnglePrecision; }
			set { this._instrumentRow.ZenithAnglePrecision = value; }
		}
		/// <summary>
		/// This returns the vertical collimation of the instrument
		/// </summary>
		public double VerticalCollimation
		{
			get { return this._instrumentRow.VerticalCollimation; }
			set { this._instrumentRow.VerticalCollimation = value; }
		}
		/// <summary>
		/// This returns the SurveyId of the instrument
		/// </summary>
		public Int64 SurveyId
		{
			get { return this._instrumentRow.SurveyId; }
			set { this._instrumentRow.SurveyId = value; }
		}
		/// <summary>
		/// This returns the stadia factor of the instrument
		/// </summary>
		public double StadiaFactor
		{
			get { return this._instrumentRow.StadiaFactor; }
			set { this._instrumentRow.StadiaFactor = value; }
		}
		/// <summary>
		/// This returns the original id of the instrument
		/// </summary>
		public string OriginalId
		{
			get { return this._instrumentRow.OriginalId; }
			set { this._instrumentRow.OriginalId = value; }
		}
		/// <summary>
		/// This returns the serial number of the instrument
		/// </summary>
		public string SerialNumber
		{
			get { return this._instrumentRow.SerialNumber; }
			set { this._instrumentRow.SerialNumber = value; }
		}
		/// <summary>
		/// This returns the refractive index of the instrument
		/// </summary>
		public double RefractiveIndex
		{
			get { return this._instrumentRow.RefractiveIndex; }
			set { this._instrumentRow.RefractiveIndex = value; }
		}
		/// <summary>
		/// This returns the model name of the instrument
		/// </summary>
		public string Model
		{
			get { return this._instrumentRow.Model; }
			set { this._instrumentRow.Model = value; }
		}
		/// <summary>
		/// This returns the manufacturer name of the instrument
		/// </summary>
		public string Manufacturer
		{
			get { return this._instrumentRow.Manufacturer; }
			set { this._instrumentRow.Manufacturer = value; }
		}
		/// <summary>
		/// This returns the horizontal collimation of the instrument
		/// </summary>
		public double HorizontalCollimation
		{
			get { return this._instrumentRow.HorizontalCollimation; }
			set { this._instrumentRow.HorizontalCollimation = value; }
		}
		/// <summary>
		/// This returns the horizontal angle precision of the instrument
		/// </summary>
		public double HorizontalAnglePrecision
		{
			get { return this._instrumentRow.HorizontalAnglePrecision; }
			set { this._instrumentRow.HorizontalAnglePrecision = value; }
		}
		/// <summary>
		/// This returns the E.D.M. vertical offset of the instrument
		/// </summary>
		public double EdmVerticalOffset
		{
			get { return this._instrumentRow.EdmVerticalOffset; }
			set { this._instrumentRow.EdmVerticalOffset = value; }
		}
		/// <summary>
		/// This returns the E.D.M accuracy PPM of the instrument
		/// </summary>
		public double EdmAccuracyPPM
		{
			get { return this._instrumentRow.EdmAccuracyPPM; }
			set { this._instrumentRow.EdmAccuracyPPM = value; }
		}
		/// <summary>
		/// This returns the E.D.M accuracy constant of the instrument
		/// </summary>
		public double EdmAccuracyConstant
		{
			get { return this._instrumentRow.EdmAccuracyConstant; }
			set { this._instrumentRow.EdmAccuracyConstant = value; }
		}
		/// <summary>
		/// This returns the carrier wavelength of the instrument 
		/// </summary>
		public double CarrierWavelength
		{
			get { return this._instrumentRow.CarrierWavelength; }
			set { this._instrumentRow.CarrierWavelength = value; }
		}
		/// <summary>
		/// This returns refraction coefficient values of the instrument
		/// </summary>
		public double RefractionCoefficient
		{
			get { return this._instrumentRow.RefractionCoefficient; }
			set { this._instrumentRow.RefractionCoefficient = value; }
		}
		/// <summary>
		/// This returns a boolean to indicate whether to apply refraction coefficient or not
		/// </summary>
		public bool ApplyRefractionCoefficient
		{
			get { return this._instrumentRow.ApplyRefractionCoefficient; }
			set { this._instrumentRow.ApplyRefractionCoefficient = value; }
		}
		/// <summary>
		/// This returns the sphericity of the instrument
		/// </summary>
		public double Sphericity
		{
			get { return this._instrumentRow.Sphericity; }
			set { this._instrumentRow.Sphericity = value; }
		}
		/// <summary>
		/// This returns the prism eccentric of the instrument
		/// </summary>
		public double PrismEccentricity
		{
			get { return this._instrumentRow.PrismEccentricity; }
			set { this._instrumentRow.PrismEccentricity = value; }
		}
		/// <summary>
		/// Gets or Sets the Project associated with this instance
		/// </summary>
		public Int64 ProjectId
		{
			get { return this._instrumentRow.ProjectId; }
			set { this._instrumentRow.ProjectId = value; }
		}
		/// <summary>
		/// This returns the ObjectId of the instrument
		/// </summary>
        public Int64 ObjectId
		{
			get { return this._instrumentRow.ObjectId; }
			// Only code in this assembly may set ObjectId, so callers outside cannot rebind the
			// record's identity.
			internal set { this._instrumentRow.ObjectId = value; }
		}
		#endregion  --- Properties	

		#endregion --- Public Functions

		#region --- Public/Internal Functions

		internal SurveyInstrumentDetails()
		{
			_instrumentRow = null;
		}

		internal SurveyInstrumentDetails( SurveyDB.InstrumentDetailsRow pt)
		{
			_instrumentRow = pt;
		}

		/// <summary>
		/// Exposes the underlying row to the assembly so the data layer can work with it directly.
		/// </summary>
		internal SurveyDB.InstrumentDetailsRow Data 
		{
			get { return _instrumentRow; } 
		}

		/// <summary>
		/// Writing DBNull marks the row Modified, so a later Save will write the cleared value.
		/// </summary>
		public void SetNull( string name ) 
		{ 
			_instrumentRow [name] = System.DBNull.Value ; 
		}

		/// <summary>
		/// Checks to see if the passed in value is empty or not.
		/// If empty, throws an exception
		/// This is used for the OriginalId property.
		/// </summary>
		/// <param name="value"></param>
		public void CheckKeyValue(string value)
		{
			// Both null and the empty string are rejected, since OriginalId serves as a key for
			// the record.
			if ((null == value || value.Length == 0))
				throw new Exception(string.Format(LocalizedStrings.GetString("ExcValueIsEmpty"), "OriginalId")); 
		}

		#endregion --- Public Functions

		#region --- Save Functions
		/// <summary>
		/// Unchanged rows are skipped; Added, Modified and Deleted rows are passed to the manager.
		/// </summary>
		public void Save()
		{
			// Anything to save?
			if( _instrumentRow.RowState == System.Data.DataRowState.Unchanged )
				return ;

			// The row's table is assumed to belong to a DataSet; a row never added to a DataSet
			// table would make ds null here.
			DataSet ds = _instrumentRow.Table.DataSet;
            // The update manager is looked up from the DataSet's extended properties rather than
            // held by this object, so every wrapper over rows of the same DataSet saves through
            // the same manager.
            object fo = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
			// If the DataSet carries no update manager under that key, Save does nothing and the
			// change stays only in memory, with no error raised.
			if (fo is SurveyUpdateManager)
			{
				SurveyUpdateManager manager = fo as SurveyUpdateManager;
				manager.SaveRow(_instrumentRow);
			}
		}
		#endregion --- Save Functions
	}
}
