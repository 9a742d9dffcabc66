// The map's ASCII import (050) reads a parsed point and the preview's columns by role: the role
// names (PropertyIdType), a point's value of a role, a preview column's role, and the converter base
// its dialog derives from (coordinates through a coordinate system transform, elevations from the
// file's linear unit to meters). Written from 050's callers.
using System;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Shared.AsciiImport
{
    /// <summary>
    /// The role of a column, in the order of ParserConfig.IndexProps (easting, northing, elevation,
    /// point number, description). X, Y and ELEVATION are the same roles under the names the import
    /// processor uses.
    /// </summary>
    public enum PropertyIdType
    {
        XCoord = 0,
        YCoord = 1,
        Elevation = 2,
        PointNumber = 3,
        Description = 4,
        X = XCoord,
        Y = YCoord,
        ELEVATION = Elevation
    }

    public partial class AsciiPoint
    {
        public bool IsDataColumnSpecified(PropertyIdType id)
        {
            switch (id)
            {
                case PropertyIdType.XCoord: return XSpecified;
                case PropertyIdType.YCoord: return YSpecified;
                case PropertyIdType.Elevation: return ZSpecified;
                case PropertyIdType.PointNumber: return NameSpecified;
                case PropertyIdType.Description: return DescriptionSpecified;
                default: return false;
            }
        }

        public object GetDataColumn(PropertyIdType id)
        {
            switch (id)
            {
                case PropertyIdType.XCoord: return X;
                case PropertyIdType.YCoord: return Y;
                case PropertyIdType.Elevation: return Z;
                case PropertyIdType.PointNumber: return Name;
                case PropertyIdType.Description: return Description;
                default: return null;
            }
        }
    }

    public partial class ColumnDescriptor
    {
        /// <summary>The column's role in its format.</summary>
        public PropertyIdType Id { get; set; }

        /// <summary>Gives each column of a preview the role its format's IndexProps assigns it.</summary>
        public static void AssignRoles(ColumnDescriptor[] columns, ParserConfig config)
        {
            for (int role = 0; config.IndexProps != null && role < config.IndexProps.Length; role++)
            {
                int column = config.IndexProps[role];
                if (column >= 0 && column < columns.Length)
                    columns[column].Id = (PropertyIdType)role;
            }
        }
    }

    /// <summary>
    /// Converts imported points: X/Y through a coordinate system transform (when there is one),
    /// elevations from the file's linear unit (ImportZElevation) to meters on import and back on export.
    /// </summary>
    public abstract class CoordUnitsConverterBase : ICoordUnitsConverterBase
    {
        private readonly MgCoordinateSystemTransform transform;
        private readonly bool isImport;

        protected CoordUnitsConverterBase(MgCoordinateSystemTransform transform, bool isImport)
        {
            this.transform = transform;
            this.isImport = isImport;
        }

        protected abstract MgCoordinateSystemFactory CoordinateSystemFactory { get; }

        public LinearType ImportZElevation { get; set; }

        public bool NeedsCoordSysConversion { get { return transform != null; } }

        public bool NeedsUnitsConversion { get { return MetersPerUnit() != 1.0; } }

        public double[] ConvertCoordinate(double x, double y)
        {
            MgCoordinate c = transform.Transform(x, y);
            return new[] { c.GetX(), c.GetY() };
        }

        public double ConvertUnits(double value)
        {
            return isImport ? value * MetersPerUnit() : value / MetersPerUnit();
        }

        private double MetersPerUnit()
        {
            switch (ImportZElevation)
            {
                case LinearType.USSurveyFoot: return 1200.0 / 3937.0;
                case LinearType.International_Foot_ft: return 0.3048;
                case LinearType.Chain: return 20.1168;
                default: return 1.0;
            }
        }
    }
}
