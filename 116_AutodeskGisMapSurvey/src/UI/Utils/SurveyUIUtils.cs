using System.Text;
using System.Drawing.Design;
using System.ComponentModel;

using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>
    /// Define a Expando class which used to display as property grid
    /// </summary>
    [TypeConverter(typeof(PropertySorterConverter))]
    public class SurveyUnitsExp : SurveyBaseExp
    {
        /// <summary>
        /// This field holds the wrapped object exactly as it was passed in. The constructor neither
        /// checks it for null nor copies it.
        /// </summary>
        private object objToExp;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="sData">The wrapped survey object</param>
        public SurveyUnitsExp(object sData)
        {
            // A null sData is accepted here, and SurveyObject then returns null.
            this.objToExp = sData;
        }

        /// <summary>
        /// Get Survey object
        /// </summary>
        public override object SurveyObject
        {
            get
            {
                // The wrapped object is returned with no conversion, and the base class sees it
                // only through this override.
                return this.objToExp;
            }
        }

        /// <summary>
        /// Override the to string
        /// </summary>
        public override string ToString()
        {
            // The grid shows this localized "SurveyUnitsName" text as the label for the whole
            // expandable object in place of the type name. The string comes from resources, so
            // changing it changes a resource key and not a literal.
            return LocalizedStrings.GetString("SurveyUnitsName");
        }

        //----------------------------------------- Properties -------------------------

        /// <summary>
        ///Width units used by the survey data
        /// </summary>
        [CollectionString("foot, USSurveyFoot, inch, millimeter, centimeter, meter, kilometer")]
        [GlobalizedDescriptionAttribute("SurveyUnitsWidthUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty WidthUnit
        {
            get
            {
                // Every accessor reads and writes through the base indexer with a string key that
                // matches the property name. Renaming a property therefore also needs its key
                // string changed, or it will read a different entry from the one it writes.
                return (SurveyProperty)(this["WidthUnit"]);
            }

            set
            {
                // The value is stored as the SurveyProperty object itself, not as a copy of its
                // contents.
                this["WidthUnit"] = value;
            }
        }

        /// <summary>
        ///Volume units used by the survey data
        /// </summary>
        [CollectionString("US_gallon, IMP_gallon, cubicInch, cubicFeet, cubicYard, acreFeet, cubicMeter, liter, hectareMeter")]
        [GlobalizedDescriptionAttribute("SurveyUnitsVolumeUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty VolumeUnit
        {
            get
            {
                return (SurveyProperty)(this["VolumeUnit"]);
            }

            set
            {
                this["VolumeUnit"] = value;
            }
        }

        /// <summary>
        ///Velocity units used by the survey data
        /// </summary>
        [CollectionString("feetPerSecond, milesPerHour, metersPerSecond, kilometersPerHour")]
        [GlobalizedDescriptionAttribute("SurveyUnitsVelocityUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty VelocityUnit
        {
            get
            {
                return (SurveyProperty)(this["VelocityUnit"]);
            }

            set
            {
                this["VelocityUnit"] = value;
            }
        }

        /// <summary>
        ///Temperature units used by the survey data
        /// </summary>
        [CollectionString("fahrenheit, kelvin, celsius")]
        [GlobalizedDescriptionAttribute("SurveyUnitsTemperatureUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty TemperatureUnit
        {
            get
            {
                // TemperatureUnit has three choices. The getter casts to SurveyProperty just as
                // the other unit properties do.
                return (SurveyProperty)(this["TemperatureUnit"]);
            }

            set
            {
                this["TemperatureUnit"] = value;
            }
        }

        /// <summary>
        ///Pressure units used by the survey data
        /// </summary>
        [CollectionString("inchHG, inHG, HPA, milliBars, mmHG, millimeterHG")]
        [GlobalizedDescriptionAttribute("SurveyUnitsPressureUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty PressureUnit
        {
            get
            {
                // The pressure choices include near-duplicates such as inchHG and inHG, and mmHG
                // and millimeterHG. Each is a separate entry in EnumStringConverter's list, so
                // removing one breaks any stored value that uses that spelling.
                return (SurveyProperty)(this["PressureUnit"]);
            }

            set
            {
                this["PressureUnit"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the linear unit.
        /// </summary>

        [CollectionString("foot, USSurveyFoot, inch, mile, millimeter, centimeter, meter, kilometer")]
        [GlobalizedDescriptionAttribute("SurveyUnitsLinearUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat")]
        [PropertyOrder(1)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty LinearUnit
        {
            get
            {
                // PropertyOrder sets where LinearUnit appears within "SurveyUnitsCat":
                // ElevationUnit is 0, LinearUnit is 1 and AngularUnit is 2. Properties with no
                // PropertyOrder attribute rely on the category attribute's second argument and the
                // sorting done by PropertySorterConverter.
                return (SurveyProperty)(this["LinearUnit"]);
            }

            set
            {
                // CheckKeyValue runs before the store, so a value it rejects never reaches the
                // "LinearUnit" entry. Of the unit properties only LinearUnit is checked this way,
                // which makes it the one unit the grid treats as a key.
                CheckKeyValue(value);
                this["LinearUnit"] = value;
            }
        }

        /// <summary>
        ///Lat long angular units and format used by the survey data
        /// </summary>
        [CollectionString("radians, grads, \"decimal degrees\", \"decimal dd.mm.ss\"")]
        [GlobalizedDescriptionAttribute("SurveyUnitsLatLongAngularUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty LatLongAngularUnit
        {
            get
            {
                // In the CollectionString list the escaped quotes keep "decimal degrees" and
                // "decimal dd.mm.ss" each as a single choice, even though each one contains a
                // space.
                return (SurveyProperty)(this["LatLongAngularUnit"]);
            }

            set
            {
                this["LatLongAngularUnit"] = value;
            }
        }
 
        /// <summary>
        ///Height units used by the survey data
        /// </summary>
        [CollectionString("foot, USSurveyFoot, inch, millimeter, centimeter, meter, kilometer")]
        [GlobalizedDescriptionAttribute("SurveyUnitsHeightUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty HeightUnit
        {
            get
            {
                return (SurveyProperty)(this["HeightUnit"]);
            }

            set
            {
                this["HeightUnit"] = value;
            }
        }

        /// <summary>
        ///Flow units used by the survey data
        /// </summary>
        [CollectionString("US_gallonPerDay, IMP_gallonPerDay, cubicFeetDay, US_gallonPerMinute, IMP_gallonPerMinute, acreFeetDay, cubicFeetSecond, cubicMeterSecond, literPerSecond, literPerMinute")]
        [GlobalizedDescriptionAttribute("SurveyUnitsFlowUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty FlowUnit
        {
            get
            {
                // FlowUnit shares the same indexer storage and has no key check, so any
                // SurveyProperty is stored as given.
                return (SurveyProperty)(this["FlowUnit"]);
            }

            set
            {
                this["FlowUnit"] = value;
            }
        }
 
        /// <summary>
        /// Gets or sets the elevation unit.
        /// </summary>

        [CollectionString("meter, kilometer, feet, miles")]
        [GlobalizedDescriptionAttribute("SurveyUnitsElevationUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat")]
        [PropertyOrder(0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty ElevationUnit
        {
            get
            {
                // ElevationUnit carries PropertyOrder(0) and so comes first among the ordered unit
                // properties. Its choice list uses "feet" and "miles", while the other length
                // units use "foot" and "mile", so spellings must match this list exactly for this
                // property.
                return (SurveyProperty)(this["ElevationUnit"]);
            }

            set
            {
                this["ElevationUnit"] = value;
            }
        }

        /// <summary>
        ///Direction (bearing) units and format used by the survey data
        /// </summary>
        [CollectionString("radians, grads, \"decimal degrees\", \"decimal dd.mm.ss\"")]
        [GlobalizedDescriptionAttribute("SurveyUnitsDirectionUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty DirectionUnit
        {
            get
            {
                return (SurveyProperty)(this["DirectionUnit"]);
            }

            set
            {
                this["DirectionUnit"] = value;
            }
        }
 
        /// <summary>
        ///Diameter units used by the survey data
        /// </summary>
        [CollectionString("foot, USSurveyFoot, inch, millimeter, centimeter, meter, kilometer")]
        [GlobalizedDescriptionAttribute("SurveyUnitsDiameterUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty DiameterUnit
        {
            get
            {
                // DiameterUnit offers the same seven length choices as WidthUnit and HeightUnit,
                // without "mile", which LinearUnit alone adds.
                return (SurveyProperty)(this["DiameterUnit"]);
            }

            set
            {
                this["DiameterUnit"] = value;
            }
        }
 
        /// <summary>
        ///Area units used by the survey data
        /// </summary>
        [CollectionString("acre, squareFoot, squareInch, squareMiles, hectare, squareMeter, squareMillimeter, squareCentimeter")]
        [GlobalizedDescriptionAttribute("SurveyUnitsAreaUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty AreaUnit
        {
            get
            {
                // The area choices mix imperial and metric units in a single list, and
                // EnumStringConverter shows them in the order written here.
                return (SurveyProperty)(this["AreaUnit"]);
            }

            set
            {
                this["AreaUnit"] = value;
            }
        }

        /// <summary>
        ///Angular units and format used by the survey data
        /// </summary>
        [CollectionString("radians, grads, \"decimal degrees\", \"decimal dd.mm.ss\"")]
        [GlobalizedDescriptionAttribute("SurveyUnitsAngularUnitDesc")]
        [GlobalizedCategory("SurveyUnitsCat")]
        [PropertyOrder(2)]
        [ReadOnly(false)]
        [TypeConverter(typeof(EnumStringConverter))]
        public SurveyProperty AngularUnit
        {
            get
            {
                // AngularUnit has PropertyOrder(2), which places it after LinearUnit in the units
                // category. It offers the same four choices as LatLongAngularUnit and
                // DirectionUnit.
                return (SurveyProperty)(this["AngularUnit"]);
            }

            set
            {
                this["AngularUnit"] = value;
            }
        }
    }

    /// <summary>
    /// Define a Expando class which used to display as property grid
    /// </summary>
    [TypeConverter(typeof(PropertySorterConverter))]
    public class SurveyCoordinateSystemExp : SurveyBaseExp
    {
        private object objToExp;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="sData">The wrapped survey object</param>
        public SurveyCoordinateSystemExp(object sData)
        {
            this.objToExp = sData;
        }

        /// <summary>
        /// Get Survey object
        /// </summary>
        public override object SurveyObject
        {
            get
            {
                return this.objToExp;
            }
        }

        /// <summary>
        /// Override the to string
        /// </summary>
        public override string ToString()
        {
            // The collapsed grid row shows this localized label for the coordinate system object.
            return LocalizedStrings.GetString("SurveyCoordinateSystemName");
        }
        //----------------------------------------- Properties -------------------------

        /// <summary>
        /// Gets or sets the horizon Datum.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemHorizontalDatumDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty HorizontalDatum
        {
            get
            {
                return (SurveyProperty)(this["HorizontalDatum"]);
            }

            set
            {
                this["HorizontalDatum"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the vertical Datum.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemVerticalDatumDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty VerticalDatum
        {
            get
            {
                return (SurveyProperty)(this["VerticalDatum"]);
            }

            set
            {
                this["VerticalDatum"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the horizon coordinate system Name.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemHorizontalCoordSysNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty HorizontalCoordSysName
        {
            get
            {
                return (SurveyProperty)(this["HorizontalCoordSysName"]);
            }

            set
            {
                this["HorizontalCoordSysName"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the vertical coordinate system Name.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemVerticalCoordSysNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty VerticalCoordSysName
        {
            get
            {
                return (SurveyProperty)(this["VerticalCoordSysName"]);
            }

            set
            {
                this["VerticalCoordSysName"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the geographic coordinate system Name.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemGeographicCoordSysNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat")]
        [ReadOnly(false)]
        [PropertyOrder(4)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty GeographicCoordSysName
        {
            get
            {
                return (SurveyProperty)(this["GeographicCoordSysName"]);
            }

            set
            {
                this["GeographicCoordSysName"] = value;
            }
        }

        /// <summary>
        /// Gets or sets Name of the geocentric coordinate system (ECEF) that describes the
        /// location and orientation of the XYZ Earth-centered coordinate system.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemGeocentricCoordSysNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty GeocentricCoordSysName
        {
            // The category ordering puts GeocentricCoordSysName among the properties that have no
            // explicit PropertyOrder.
            get
            {
                return (SurveyProperty)(this["GeocentricCoordSysName"]);
            }

            set
            {
                this["GeocentricCoordSysName"] = value;
            }
        }

        /// <summary>
        /// Gets or sets Name of the fitted coordinate system.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemFittedCoordSysNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty FittedCoordSysName
        {
            get
            {
                return (SurveyProperty)(this["FittedCoordSysName"]);
            }

            set
            {
                this["FittedCoordSysName"] = value;
            }
        }

        /// <summary>
        /// Gets or sets Name of the local coordinate system.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemLocalCoordSysNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty LocalCoordSysName
        {
            get
            {
                return (SurveyProperty)(this["LocalCoordSysName"]);
            }

            set
            {
                this["LocalCoordSysName"] = value;
            }
        }

        /// <summary>
        /// Gets or sets Name of the projected coordinate system.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemProjectedCoordSysNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat")]
        [ReadOnly(false)]
        [PropertyOrder(5)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty ProjectedCoordSysName
        {
            get
            {
                return (SurveyProperty)(this["ProjectedCoordSysName"]);
            }

            set
            {
                this["ProjectedCoordSysName"] = value;
            }
        }

        /// <summary>
        /// Gets or sets Name of the compound coordinate system.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemCompoundCoordSysNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty CompoundCoordSysName
        {
            get
            {
                return (SurveyProperty)(this["CompoundCoordSysName"]);
            }

            set
            {
                this["CompoundCoordSysName"] = value;
            }
        }

        /// <summary>
        /// Angle that all Xs and Ys are rotated around the origin in the site coordinate system.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemRotationAngleDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(DoubleDataConverter))]
        public SurveyProperty RotationAngle
        {
            get
            {
                // RotationAngle is the only coordinate system property that uses
                // DoubleDataConverter. All the other coordinate system properties are edited as
                // text through StringDataConverter.
                return (SurveyProperty)(this["RotationAngle"]);
            }

            set
            {
                this["RotationAngle"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the description.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemDescriptionDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat")]
        [ReadOnly(false)]
        [PropertyOrder(1)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Description
        {
            get
            {
                return (SurveyProperty)(this["Description"]);
            }

            set
            {
                this["Description"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the name of the coordinate system or local datum.
        /// </summary>
        [ReadOnly(false)]
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat")]
        [PropertyOrder(0)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Name
        {
            get
            {
                // Name has PropertyOrder(0) and comes first in the coordinate system category,
                // followed by Description (1), EpsgCode (2), OgcWktCode (3),
                // GeographicCoordSysName (4) and ProjectedCoordSysName (5). Reusing an order
                // number makes the relative position of those properties depend on the sorter.
                return (SurveyProperty)(this["Name"]);
            }

            set
            {
                this["Name"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the ellipsoid name.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemEllipsoidNameDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty EllipsoidName
        {
            get
            {
                return (SurveyProperty)(this["EllipsoidName"]);
            }

            set
            {
                this["EllipsoidName"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the datum of the earth's surface which is the reference from which all
        /// elevations are measured.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemDatumDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Datum
        {
            get
            {
                return (SurveyProperty)(this["Datum"]);
            }

            set
            {
                this["Datum"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the filepath and name of the coordinate system file that defines this
        /// coordinate system.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemFileLocationDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty FileLocation
        {
            get
            {
                // FileLocation is held as a string, and this class never opens or checks the path.
                return (SurveyProperty)(this["FileLocation"]);
            }

            set
            {
                this["FileLocation"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the epsg code.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemEpsgCodeDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat")]
        [ReadOnly(false)]
        [PropertyOrder(2)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty EpsgCode
        {
            get
            {
                // EpsgCode is stored and edited as a string through StringDataConverter, so it is
                // not parsed as a number here.
                return (SurveyProperty)(this["EpsgCode"]);
            }

            set
            {
                this["EpsgCode"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the OGC WKT Code.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyCoordinateSystemOgcWktCodeDesc")]
        [GlobalizedCategory("SurveyCoordinateSystemCat")]
        [ReadOnly(false)]
        [PropertyOrder(3)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty OgcWktCode
        {
            get
            {
                return (SurveyProperty)(this["OgcWktCode"]);
            }

            set
            {
                this["OgcWktCode"] = value;
            }
        }
    }

    /// <summary>
    /// Define a Expando class which used to display as property grid
    /// </summary>
    [TypeConverter(typeof(PropertySorterConverter))]
    public class SurveyApplicationExp : SurveyBaseExp
    {
        private object objToExp;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="sData">The wrapped survey object</param>
        public SurveyApplicationExp(object sData)
        {
            this.objToExp = sData;
        }

        /// <summary>
        /// Get Survey object
        /// </summary>
        public override object SurveyObject
        {
            get
            {
                return this.objToExp;
            }
        }

        /// <summary>
        /// Override the to string
        /// </summary>
        public override string ToString()
        {
            // The collapsed grid row shows this localized label for the application object.
            return LocalizedStrings.GetString("SurveyApplicationName");
        }

        //-------------------------- PROPERTIES ------------------

        /// <summary>
        /// Gets or sets the description.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyApplicationDescriptionDesc")]
        [GlobalizedCategory("SurveyApplicationCat")]
        [ReadOnly(false)]
        [PropertyOrder(1)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Description
        {
            get
            {
                // This Description belongs to the application and is separate from the coordinate
                // system's Description. Each one reads the "Description" key from its own wrapper
                // instance.
                return (SurveyProperty)(this["Description"]);
            }

            set
            {
                this["Description"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the manufacturer.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyApplicationManufacturerDesc")]
        [GlobalizedCategory("SurveyApplicationCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Manufacturer
        {
            get
            {
                return (SurveyProperty)(this["Manufacturer"]);
            }

            set
            {
                this["Manufacturer"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyApplicationNameDesc")]
        [GlobalizedCategory("SurveyApplicationCat")]
        [ReadOnly(false)]
        [PropertyOrder(0)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty Name
        {
            get
            {
                // The application Name has PropertyOrder(0), Description has 1 and TimeStamp has
                // 2. Manufacturer, ManufacturerUrl and VersionInfo carry only the category
                // ordering.
                return (SurveyProperty)(this["Name"]);
            }

            set
            {
                // The application Name is checked with CheckKeyValue before it is stored, in the
                // same way as LinearUnit. Manufacturer, Description and the other application
                // fields are written without any check.
                CheckKeyValue(value);
                this["Name"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the time stamp.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyApplicationTimeStampDesc")]
        [GlobalizedCategory("SurveyApplicationCat")]
        [ReadOnly(false)]
        [PropertyOrder(2)]
        [Editor(typeof(DateTimeEditor), typeof(UITypeEditor))]
        public SurveyProperty TimeStamp
        {
            get
            {
                // TimeStamp has no TypeConverter attribute. Instead it is edited through
                // DateTimeEditor, registered as a UITypeEditor, which makes it the only property
                // here that opens a custom editor in the grid.
                return (SurveyProperty)(this["TimeStamp"]);
            }

            set
            {
                // The setter stores whatever SurveyProperty the editor returns without validating
                // it. Any check on the date is left to DateTimeEditor.
                this["TimeStamp"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the manufacturer URL.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyApplicationManufacturerUrlDesc")]
        [GlobalizedCategory("SurveyApplicationCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty ManufacturerUrl
        {
            get
            {
                // ManufacturerUrl is held as plain text through StringDataConverter, so no URL
                // format is enforced here.
                return (SurveyProperty)(this["ManufacturerUrl"]);
            }

            set
            {
                this["ManufacturerUrl"] = value;
            }
        }

        /// <summary>
        /// Gets or sets the version info.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyApplicationVersionInfoDesc")]
        [GlobalizedCategory("SurveyApplicationCat", 0)]
        [ReadOnly(false)]
        [TypeConverter(typeof(StringDataConverter))]
        public SurveyProperty VersionInfo
        {
            get
            {
                // VersionInfo is free text, so this class neither parses nor compares it.
                return (SurveyProperty)(this["VersionInfo"]);
            }

            set
            {
                this["VersionInfo"] = value;
            }
        }

    }
}
