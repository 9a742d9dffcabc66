using System;
using System.Data;

namespace Autodesk.Gis.Map.Survey
{
	/// <summary>
	/// Wraps one UnitsRow and passes every property straight through to it. An instance made with
	/// the parameterless constructor has no row, so any member call on it throws.
	/// </summary>
	public class SurveyUnits
	{
        private SurveyDB.UnitsRow _unitsRow;

        /// <summary>
        /// This uses the typed row's own null test. The typed property getters usually throw when
        /// the column holds DBNull, so call this before reading a property.
        /// </summary>
        public bool IsNull(string propName)
		{
            return _unitsRow.IsNull(propName);
		}
        
        /// <summary>
        /// A property used to get and set the width unit.
        /// </summary>
        [SurveyProperty()]
        public string WidthUnit
		{
			get{return _unitsRow.WidthUnit;}
            set { _unitsRow.WidthUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the volume unit.
        /// </summary>
        [SurveyProperty()]
        public string VolumeUnit
		{
			get{return _unitsRow.VolumeUnit;}
            set { _unitsRow.VolumeUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the velocity unit.
        /// </summary>
        [SurveyProperty()]
        public string VelocityUnit
		{
			get{return _unitsRow.VelocityUnit;}
            set { _unitsRow.VelocityUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the temperature unit.
        /// </summary>
        [SurveyProperty()]
        public string TemperatureUnit
		{
			get{return _unitsRow.TemperatureUnit;}
            set { _unitsRow.TemperatureUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the survey id.
        /// </summary>
        [SurveyProperty()]
        public Int64 SurveyId
		{
			// SurveyId and ProjectId are Int64 keys that link this units row to its survey and
			// project.
			get{return _unitsRow.SurveyId;}
            set { _unitsRow.SurveyId = value; }
        }

        /// <summary>
        /// A property used to get and set the pressure unit.
        /// </summary>
        [SurveyProperty()]
        public string PressureUnit
		{
			get{return _unitsRow.PressureUnit;}
            set { _unitsRow.PressureUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the linear unit.
        /// </summary>
        [SurveyProperty()]
        public string LinearUnit
		{
			get{return _unitsRow.LinearUnit;}
            set { _unitsRow.LinearUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the latitude-longitude angular unit.
        /// </summary>
        [SurveyProperty()]
        public string LatLongAngularUnit
		{
			get{return _unitsRow.LatLongAngularUnit;}
            set { _unitsRow.LatLongAngularUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the height unit.
        /// </summary>
        [SurveyProperty()]
        public string HeightUnit
		{
			get{return _unitsRow.HeightUnit;}
            set { _unitsRow.HeightUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the flow unit.
        /// </summary>
        [SurveyProperty()]
        public string FlowUnit
		{
			get{return _unitsRow.FlowUnit;}
            set { _unitsRow.FlowUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the elevation unit.
        /// </summary>
        [SurveyProperty()]
        public string ElevationUnit
		{
			get{return _unitsRow.ElevationUnit;}
            set { _unitsRow.ElevationUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the direction unit.
        /// </summary>
        [SurveyProperty()]
        public string DirectionUnit
		{
			get{return _unitsRow.DirectionUnit;}
            set { _unitsRow.DirectionUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the diameter unit.
        /// </summary>
        [SurveyProperty()]
        public string DiameterUnit
		{
			get{return _unitsRow.DiameterUnit;}
            set { _unitsRow.DiameterUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the area unit.
        /// </summary>
        [SurveyProperty()]
        public string AreaUnit
		{
			get{return _unitsRow.AreaUnit;}
            set { _unitsRow.AreaUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the angular unit.
        /// </summary>
        [SurveyProperty()]
        public string AngularUnit
		{
			get{return _unitsRow.AngularUnit;}
            set { _unitsRow.AngularUnit = value; }
        }

        /// <summary>
        /// A property used to get and set the project id.
        /// </summary>
        [SurveyProperty()]
        public Int64 ProjectId
		{
			get{return _unitsRow.ProjectId;}
            set { _unitsRow.ProjectId = value; }
        }

        /// <summary>
        /// A property used to get the object id.
        /// </summary>
        [SurveyProperty()]
        public Int64 ObjectId
		{
			get{return _unitsRow.ObjectId;}
            // Only the assembly may assign ObjectId, because it identifies the row in the store.
            internal set { _unitsRow.ObjectId = value; }
        }

        /// <summary>
        /// This leaves the row null. Every member dereferences it, so the instance must not be used
        /// until it has a row.
        /// </summary>
        internal SurveyUnits() { _unitsRow = null; }
        internal SurveyUnits(SurveyDB.UnitsRow pt) { _unitsRow = pt; }
        internal SurveyDB.UnitsRow Data { get { return _unitsRow; } }

        public void SetNull(string name)
        {
            // The column name must exist in the Units table, otherwise the indexer throws.
            _unitsRow[name] = DBNull.Value;
        }

        /// <summary>
        /// Rejects both null and "". The message always names LinearUnit, whatever value was
        /// actually passed in.
        /// </summary>
        public void CheckKeyValue(string value)
        {
            if (value == null || value.Length == 0)
            {
                throw (new Exception( string.Format(Resources.LocalizedStrings.GetString("ExcValueIsEmpty"),   "LinearUnit" )     ));
            }
        }

        public void Save() 
		{
            // An unmodified row is skipped, so no call to the store is made.
            if (this._unitsRow.RowState == DataRowState.Unchanged)
                return;
            DataSet ds = this._unitsRow.Table.DataSet;
            // The save goes through the SurveyUpdateManager stored in the DataSet's extended
            // properties. Without one, Save silently does nothing and the row stays modified.
            object updateManager = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
            if (updateManager is SurveyUpdateManager)
                ((SurveyUpdateManager)updateManager).SaveRow(this._unitsRow);
        }
	}
}
