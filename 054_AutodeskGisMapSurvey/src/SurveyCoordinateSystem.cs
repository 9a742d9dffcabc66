using System;
using System.Data;

namespace Autodesk.Gis.Map.Survey
{
    /// <summary>
    /// The class encapsulates the coordiante system table in Field Data.
    /// </summary>
    public class SurveyCoordinateSystem
    {
        /// <summary>
        /// Holder for coordiante system record in Field Data.
        /// </summary>
        private SurveyDB.CoordinateSystemRow _csRow;

        /// <summary>
        /// Determine if a coordiante system record's column is null.
        /// </summary>
        /// <param name="propName">a column's name of a coordiante record.</param>
        /// <returns>true for null, otherwise false.</returns>
        public bool IsNull(string propName)
        {
            // The name must match a column of the row's table; DataRow.IsNull throws for an
            // unknown name. A wrapper built with the parameterless constructor has no row, so this
            // and every member below fails until a row is supplied.
            return _csRow.IsNull(propName);
        }

        /// <summary>
        /// Get from/set to the "VerticalDatum" column in the field.
        /// </summary>
        public string VerticalDatum
        {
            get
            {
                // Typed-dataset getters throw StrongTypingException when the column holds DBNull,
                // so callers should test IsNull("VerticalDatum") before reading any nullable
                // column.
                return _csRow.VerticalDatum;
            }
            set
            {
                _csRow.VerticalDatum = value;
            }
        }

        /// <summary>
        /// Get from/set to the "VerticalCoordSysName" column in the field.
        /// </summary>
        public string VerticalCoordSysName
        {
            get
            {
                return _csRow.VerticalCoordSysName;
            }
            set
            {
                _csRow.VerticalCoordSysName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "SURVEYID" column in the field.
        /// </summary>
        public Int64 SurveyId
        {
            get
            {
                // The Int64 and double properties cannot return null; a DBNull column makes the
                // getter throw rather than return zero.
                return _csRow.SurveyId;
            }
            set
            {
                _csRow.SurveyId = value;
            }
        }

        /// <summary>
        /// Get from/set to the "ProjectedCoordSysName" column in the field.
        /// </summary>
        public string ProjectedCoordSysName
        {
            get
            {
                return _csRow.ProjectedCoordSysName;
            }
            set
            {
                _csRow.ProjectedCoordSysName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "OgcWktCode" column in the field.
        /// </summary>
        public string OgcWktCode
        {
            get
            {
                return _csRow.OgcWktCode;
            }
            set
            {
                _csRow.OgcWktCode = value;
            }
        }

        /// <summary>
        /// Get from/set to the "Name" column in the field.
        /// </summary>
        public string Name
        {
            get
            {
                return _csRow.Name;
            }
            set
            {
                _csRow.Name = value;
            }
        }

        /// <summary>
        /// Get from/set to the "LocalCoordSysName" column in the field.
        /// </summary>
        public string LocalCoordSysName
        {
            get
            {
                return _csRow.LocalCoordSysName;
            }
            set
            {
                _csRow.LocalCoordSysName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "HorizontalDatum" column in the field.
        /// </summary>
        public string HorizontalDatum
        {
            get
            {
                return _csRow.HorizontalDatum;
            }
            set
            {
                _csRow.HorizontalDatum = value;
            }
        }

        /// <summary>
        /// Get from/set to the "HorizontalCoordSysName" column in the field.
        /// </summary>
        public string HorizontalCoordSysName
        {
            get
            {
                return _csRow.HorizontalCoordSysName;
            }
            set
            {
                _csRow.HorizontalCoordSysName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "GeographicCoordSysName" column in the field.
        /// </summary>
        public string GeographicCoordSysName
        {
            get
            {
                return _csRow.GeographicCoordSysName;
            }
            set
            {
                _csRow.GeographicCoordSysName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "GeocentricCoordSysName" column in the field.
        /// </summary>
        public string GeocentricCoordSysName
        {
            get
            {
                return _csRow.GeocentricCoordSysName;
            }
            set
            {
                _csRow.GeocentricCoordSysName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "FittedCoordSysName" column in the field.
        /// </summary>
        public string FittedCoordSysName
        {
            get
            {
                return _csRow.FittedCoordSysName;
            }
            set
            {
                _csRow.FittedCoordSysName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "FileLocation" column in the field.
        /// </summary>
        public string FileLocation
        {
            get
            {
                return _csRow.FileLocation;
            }
            set
            {
                _csRow.FileLocation = value;
            }
        }

        /// <summary>
        /// Get from/set to the "EpsgCode" column in the field.
        /// </summary>
        public string EpsgCode
        {
            get
            {
                return _csRow.EpsgCode;
            }
            set
            {
                _csRow.EpsgCode = value;
            }
        }

        /// <summary>
        /// Get from/set to the "EllipsoidName" column in the field.
        /// </summary>
        public string EllipsoidName
        {
            get
            {
                return _csRow.EllipsoidName;
            }
            set
            {
                _csRow.EllipsoidName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "Description" column in the field.
        /// </summary>
        public string Description
        {
            get
            {
                return _csRow.Description;
            }
            set
            {
                _csRow.Description = value;
            }
        }

        /// <summary>
        /// Get from/set to the "Datum" column in the field.
        /// </summary>
        public string Datum
        {
            get
            {
                return _csRow.Datum;
            }
            set
            {
                _csRow.Datum = value;
            }
        }

        /// <summary>
        /// Get from/set to the "CompoundCoordSysName" column in the field.
        /// </summary>
        public string CompoundCoordSysName
        {
            get
            {
                return _csRow.CompoundCoordSysName;
            }
            set
            {
                _csRow.CompoundCoordSysName = value;
            }
        }

        /// <summary>
        /// Get from/set to the "RotationAngle" column in the field.
        /// </summary>
        public double RotationAngle
        {
            get
            {
                // RotationAngle is stored as a plain double, with no unit conversion or range
                // check here.
                return _csRow.RotationAngle;
            }
            set
            {
                _csRow.RotationAngle = value;
            }
        }

        /// <summary>
        /// Get from/set to the "PROJECTID" column in the field.
        /// </summary>
        public Int64 ProjectId
        {
            get
            {
                return _csRow.ProjectId;
            }
            set
            {
                _csRow.ProjectId = value;
            }
        }

        /// <summary>
        /// Get from/set to the "OBJECTID" column in the field.
        /// </summary>
        public Int64 ObjectId
        {
            get
            {
                return _csRow.ObjectId;
            }
            // ObjectId can only be set inside the assembly, which keeps the row's identity out of
            // public callers' hands.
            internal set
            {
                _csRow.ObjectId = value;
            }
        }

        /// <summary>
        /// Constructor of SurveyCoordinateSystem.
        /// </summary>
        internal SurveyCoordinateSystem()
        {
            // A null row leaves the object unusable until one is assigned; it is only reachable
            // from inside the assembly.
            _csRow = null;
        }

        /// <summary>
        /// Constructor of SurveyCoordinateSystem.
        /// </summary>
        /// <param name="pt">a row that contains the coordinate system's record.</param>
        internal SurveyCoordinateSystem(SurveyDB.CoordinateSystemRow pt)
        {
            _csRow = pt;
        }

        /// <summary>
        /// Expose the coordinate system row for developers.
        /// </summary>
        internal SurveyDB.CoordinateSystemRow Data
        {
            // This hands out the live row, not a copy, so edits made through it show up in this
            // wrapper and are picked up by Save.
            get { return _csRow; }
        }

        /// <summary>
        /// Set null for a column.
        /// </summary>
        /// <param name="name">a column's name.</param>
        public void SetNull(string name)
        {
            // Assigning DBNull marks the row Modified, so a later Save will write it. Setting a
            // non-nullable column to null throws from the DataTable constraints.
            _csRow[name] = DBNull.Value;
        }

        /// <summary>
        /// Check key's validity.
        /// </summary>
        /// <param name="name">the column name being set value.</param>
        public void CheckKeyValue(string name)
        {

        }

        /// <summary>
        /// Save the coordinate system into Field Data.
        /// </summary>
        public void Save()
        {
            // An Unchanged row has no edits to write, so Save returns early and skips the update
            // manager entirely.
            if (_csRow.RowState == DataRowState.Unchanged)
                return;


            // Save needs the row to still belong to a table inside a DataSet; a detached row has
            // no Table and this line throws.
            DataSet ds = _csRow.Table.DataSet;
            Object o = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
            // The update manager travels in the DataSet's ExtendedProperties. If it is missing or
            // of another type, Save silently does nothing and the edits stay only in memory.
            if (o is SurveyUpdateManager)
            {
                SurveyUpdateManager um = (SurveyUpdateManager)o;
                // Only this row is passed on, so other pending rows in the same DataSet are not
                // saved by this call.
                um.SaveRow(_csRow);
            }
        }
    }
}
