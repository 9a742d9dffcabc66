using System;
using System.Data;

namespace Autodesk.Gis.Map.Survey
{
    /// <summary>
    /// Base class of survey objects.
    /// </summary>
    public abstract class SurveyObject
    {
        protected SurveyObject()
        {
        }
    }


    /// <summary>
    /// This class represents a survey point.
    /// </summary>
    public class SurveyPoint : SurveyObject
    {
        private SurveyDB.SurveyPointRow _pointRow;

        /// <summary>
        /// The object id and Z are kept when the point is unloaded, so testing them does not
        /// trigger a database refresh. Every other column forces a full load first, because after
        /// unloading its DBNull would only mean "not loaded". X and Y are kept as well but still
        /// trigger the load.
        /// </summary>
        public bool IsNull(string propName)
        {
            if (propName != SurveyEngine.OBJECT_ID_COL_NAME && propName != "Z")
                this.EnsureFullyLoaded();
            
            return _pointRow.IsNull(propName);
        }

        /// <summary>
        /// A property used to get and set the latitude of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///         point.Latitude = 127.0;
		/// double lat = eqpt.Latitude;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double Latitude
		{
			// These getters do not load the point. On a partially loaded point, any property other
			// than ObjectId, X, Y and Z reads as DBNull, and the typed getter usually throws.
			get{return _pointRow.Latitude;}
            set { _pointRow.Latitude = value; }
        }


		/// <summary>
        /// A property used to get and set the longitude of the survey point. 
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///      point.Longitude = 127.1;
		/// double lat = eqpt.Longitude;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double Longitude
		{
			get{return _pointRow.Longitude;}
            set { _pointRow.Longitude = value; }
        }

        /// <summary>
        /// A property used to get and set the zone number of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///       point.ZoneNumber = zoneNo;
		/// double zoneNo  = eqpt.ZoneNumber;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public short ZoneNumber
		{
			get{return _pointRow.ZoneNumber;}
            set { _pointRow.ZoneNumber = value; }
        }

        /// <summary>
        /// A property used to get and set the time stamp of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///   point.TimeStamp = new DateTime( 2004, 8, 5, 10, 19, 18 );
		/// DateTime timeStamp = eqpt.TimeStamp;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public DateTime TimeStamp
		{
			get{return _pointRow.TimeStamp;}
            set { _pointRow.TimeStamp = value; }
        }

        /// <summary>
        /// A property used to get and set the vertical order of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code> 
		///       point.SurveyVerticalOrder = "5";
		/// double verticalOrder = eqpt.SurveyVerticalOrder;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string SurveyVerticalOrder
		{
			get{return _pointRow.SurveyVerticalOrder;}
            set { _pointRow.SurveyVerticalOrder = value; }
        }

        /// <summary>
        /// A property used to get and set the point type of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code> 
		///        point.SurveyPointType = "Control";
		/// string surveyPointType = eqpt.SurveyPointType;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string SurveyPointType
		{
			get{return _pointRow.SurveyPointType;}
            set { _pointRow.SurveyPointType = value; }
        }

        /// <summary>
        /// A property used to get and set the survey order of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///        point.SurveyOrder = "2";
		/// double order = eqpt.SurveyOrder;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string SurveyOrder
		{
			get{return _pointRow.SurveyOrder;}
            set { _pointRow.SurveyOrder = value; }
        }

        /// <summary>
        /// A property used to get and set the ID of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///         point.SurveyId = 5;
		///  Int64 surveyId = eqpt.SurveyId;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Int64 SurveyId
		{
			get{return _pointRow.SurveyId;}
            set { _pointRow.SurveyId = value; }
        }

        /// <summary>
        /// A property used to get and set the horizontal order of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///     point.SurveyHorizontalOrder = "2";
		/// double horizontalOrder = eqpt.SurveyHorizontalOrder;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string SurveyHorizontalOrder
		{
			get{return _pointRow.SurveyHorizontalOrder;}
            set { _pointRow.SurveyHorizontalOrder = value; }
        }

        /// <summary>
        /// A property used to get and set the state of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///       point.State = "Survey_Point_State_Other";
		///  string state = eqpt.State;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string State
		{
			get{return _pointRow.State;}
            set { _pointRow.State = value; }
        }

        /// <summary>
        /// A property used to get and set the role type of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///         point.RoleType = "Survey_Point_RoleType_Unknown";
		/// string roleType = eqpt.RoleType;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string RoleType
		{
			get{return _pointRow.RoleType;}
            set { _pointRow.RoleType = value; }
        }

        /// <summary>
        /// A property used to get and set the project ID of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///       point.ProjectId = 6;
		///  Int64 projectId = eqpt.ProjectId;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Int64 ProjectId
		{
			get{return _pointRow.ProjectId;}
            set { _pointRow.ProjectId = value; }
        }

        /// <summary>
        /// A property used to get and set the positional uncertainity of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code> 
		///       point.PositionalUncertainity = 1.4;
		/// double positionalUncertainity = eqpt.PositionalUncertainity;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double PositionalUncertainity
		{
			get{return _pointRow.PositionalUncertainity;}
            set { _pointRow.PositionalUncertainity = value; }
        }

        /// <summary>
        /// A property used to get and set the original id of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///      point.OriginalObjectId = "OI12";
		/// string originalId = eqpt.OriginalObjectId;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string OriginalObjectId
		{
			get{return _pointRow.OriginalObjectId;}
            set { _pointRow.OriginalObjectId = value; }
        }

        /// <summary>
        /// A property used to get and set the northing standard error of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///      point.NorthingStdError = 1.45;
		/// double northingStdError = eqpt.NorthingStdError;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double NorthingStdError
		{
			get{return _pointRow.NorthingStdError;}
            set { _pointRow.NorthingStdError = value; }
        }

        /// <summary>
        /// A property used to get and set the name of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///      point.Name = "Name1";
		/// string name = eqpt. Name;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string Name
		{
			get{return _pointRow.Name;}
            set { _pointRow.Name = value; }
        }

        /// <summary>
        /// A property used to get and set the local uncertainity of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///      point.LocalUncertainity = 13;
		///  Int32 localUncertainity = eqpt.LocalUncertainity;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double LocalUncertainity
		{
			get{return _pointRow.LocalUncertainity;}
            set { _pointRow.LocalUncertainity = value; }
        }

        /// <summary>
        /// A property used to get and set the X coordinate of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///        point.X = 145.0;
		/// double x = eqpt.X;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double X
		{
			get{return _pointRow.X;}
            set { _pointRow.X = value; }
        }

        /// <summary>
        /// A property used to get and set the Y coordinate of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///        point.Y = 45.2;
		/// double y = eqpt.Y;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double Y
		{
			get{return _pointRow.Y;}
            set { _pointRow.Y = value; }
        }

        /// <summary>
        /// A property used to get and set the Z coordinate of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///       point.Z = 45.2;
		/// double z = eqpt.Z;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double Z
		{
			get{return _pointRow.Z;}
            set { _pointRow.Z = value; }
        }

        /// <summary>
        /// A property used to get and set the elevation standard error of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///        point.ElevationStdError = 1.5;
		///  double elevationStdError = eqpt.ElevationStdError;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double ElevationStdError
		{
			get{return _pointRow.ElevationStdError;}
            set { _pointRow.ElevationStdError = value; }
        }

        /// <summary>
        /// A property used to get and set the easting standard error of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///         point.EastingStdError = 1.45;
		/// double eastingStdError = eqpt.EastingStdError;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Double EastingStdError
		{
			get{return _pointRow.EastingStdError;}
            set { _pointRow.EastingStdError = value; }
        }

        /// <summary>
        /// A property used to get and set the determined time stamp of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///  point.DeterminedTimeStamp = new DateTime( 2004, 8, 9, 14, 28, 44 );
		/// DateTime timeStamp = eqpt.DeterminedTimeStamp;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
		public DateTime DeterminedTimeStamp
		{
			get{return _pointRow.DeterminedTimeStamp;}
            set { _pointRow.DeterminedTimeStamp = value; }
        }

        /// <summary>
        /// A property used to get and set the description of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///       point.Description = "Points 1";
		/// string description = eqpt.Description;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string Description
		{
			get{return _pointRow.Description;}
            set { _pointRow.Description = value; }
        }

        /// <summary>
        /// A property used to get and set the DTM attribute of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///     point.DTMAttribute = "2354";
		/// string dimAttribute  =  point.DTMAttribute;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string DTMAttribute
		{
			get{return _pointRow.DTMAttribute;}
            set { _pointRow.DTMAttribute = value; }
        }

        /// <summary>
        /// A property used to get and set the code of the survey point.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///      point.Code = "DIA_MN";
		/// string code = eqpt.Code;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public string Code
		{
			get{return _pointRow.Code;}
            set { _pointRow.Code = value; }
        }

        /// <summary>
        /// The ObjectId property for this object.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		///Int64 objectId = eqpt.ObjectId;
		/// </code>
		/// </para>
		/// </summary>
        [SurveyProperty()]
        public Int64 ObjectId
		{
			get{return _pointRow.ObjectId;}
            internal set { _pointRow.ObjectId = value; }
        }


        /// <summary>
        /// Returns true if this point's equipment has all of its properties loaded from the database
        /// false in any other case.
        /// Note: Some properties of the point may be null event if FullyLoaded = true (if that value is null on db)
        /// </summary>
        public bool FullyLoaded
        {
            // Stored on the row itself, so every wrapper sharing the row sees the same loaded
            // state.
            get { return _pointRow.FullyLoaded; }
            internal set { _pointRow.FullyLoaded = value; }
        }

        /// <summary>
        /// This leaves the row null. Every member dereferences it, so the instance must not be used
        /// until it has a row.
        /// </summary>
        internal SurveyPoint() { _pointRow = null; }
        internal SurveyPoint(SurveyDB.SurveyPointRow pt) { _pointRow = pt; }
        internal Autodesk.Gis.Map.Survey.SurveyDB.SurveyPointRow Data { get { return _pointRow; } }

        public void SetNull(string name)
        {
            _pointRow[name] = DBNull.Value;
        }

        /// <summary>
        /// Loads the point first, then rejects a null or empty name. The message always names Name.
        /// </summary>
        public void CheckKeyValue(string name)
        {
            this.EnsureFullyLoaded();
            if (name == null || name.Length == 0)
            {
                throw (new Exception( string.Format(Resources.LocalizedStrings.GetString("ExcValueIsEmpty"),   "Name" )     ));
            }
        }

        /// <summary>
        /// Saves any and all modifications made against this field data element.
		/// <para>
		/// Sample uses:<br/>
		/// <code>
		/// eqpt.Save( );
		/// </code>
		/// </para>
		/// </summary>
        public void Save() 
		{
            // An unchanged row, including one just unloaded or refreshed and accepted, is not sent
            // to the store.
            if (this._pointRow.RowState == DataRowState.Unchanged)
                return;
            DataSet ds = this._pointRow.Table.DataSet;
            // Without a SurveyUpdateManager on the DataSet, the save is a silent no-op.
            object updateManager = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
            if (updateManager is SurveyUpdateManager)
                ((SurveyUpdateManager)updateManager).SaveRow(this._pointRow);
        }


        /// <summary>
        /// Clears every column except the object id, X, Y and Z, so a point list keeps only its
        /// position in memory.
        /// </summary>
        internal void UnloadFullObject()
        {
            //Explicitly set pointRow fields to null... the ones that user needs to get again from DB
            DataColumnCollection pointColumns = _pointRow.Table.Columns;
            DataColumn objectIdColumn = pointColumns[SurveyEngine.OBJECT_ID_COL_NAME];
            DataColumn xcol = pointColumns["X"];
            DataColumn ycol = pointColumns["Y"];
            DataColumn zcol = pointColumns["Z"];

            foreach (DataColumn col in pointColumns)
            { 
                if (col.Equals(objectIdColumn) || col.Equals(xcol) || col.Equals(ycol) || col.Equals(zcol))
                    continue;

                _pointRow[col] = DBNull.Value;
            }

            // Clearing FullyLoaded makes the next IsNull or EnsureFullyLoaded refresh the point
            // from the store.
            FullyLoaded = false;
            // Accepting the changes stops the cleared values from counting as edits. Without it,
            // Save would write the nulls back to the database. Any unsaved user edits are
            // discarded here as well.
            _pointRow.AcceptChanges();
        }

        public void EnsureFullyLoaded()
        {
            if (FullyLoaded == false)
            {
                // With no SurveyUpdateManager attached, the point stays unloaded and the check
                // runs again on the next call.
                DataSet ds = this._pointRow.Table.DataSet;
                object updateManager = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
                if (updateManager is SurveyUpdateManager)
                {
                    // Values edited before the load are set again over the refreshed ones.
                    System.Collections.Generic.Dictionary<DataColumn, object> edits = new System.Collections.Generic.Dictionary<DataColumn, object>();
                    if (_pointRow.RowState == DataRowState.Modified)
                        foreach (DataColumn col in _pointRow.Table.Columns)
                            if (!_pointRow[col, DataRowVersion.Original].Equals(_pointRow[col]))
                                edits[col] = _pointRow[col];
                    ((SurveyUpdateManager)updateManager).RefreshRow(this._pointRow);
                    FullyLoaded = true;
                    // Marks the refreshed values and the FullyLoaded flag as unchanged, so loading
                    // alone never makes Save write anything; the edits stay pending for Save.
                    _pointRow.AcceptChanges();
                    foreach (System.Collections.Generic.KeyValuePair<DataColumn, object> edit in edits)
                        _pointRow[edit.Key] = edit.Value;
                }
            }
        }

    }


    /// <summary>
    /// This class represents a survey calculated point.
    /// </summary>
    public class SurveyCalculatedPoint : SurveyPoint
    {
        /// <summary>
        /// Adds no members and shares the point row's storage and loading rules.
        /// </summary>
        internal SurveyCalculatedPoint(SurveyDB.SurveyPointRow pt) : base(pt) { }
    }


}
