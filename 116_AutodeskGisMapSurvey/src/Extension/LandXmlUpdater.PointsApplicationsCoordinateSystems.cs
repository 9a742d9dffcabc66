/*
 * Maps survey points, application records and coordinate-system records between the LandXML schema
 * classes and the survey Io objects, with one static UpdateFromTo overload per pair of types and
 * direction. Each overload returns nothing and writes into the target it is given, so the caller
 * creates that target and decides when to call. Reading from LandXML, a field is copied only when
 * it is non-null or its Specified flag is true; writing to LandXML, a field is copied only when
 * IsNull on the Io object reports it as set, and value-type fields also get their Specified flag
 * raised. Fields that change type go through UnivTypeConverter.ConvertToType, and a null result
 * leaves the target field as it was. In both directions a field the source lacks keeps the value
 * the target already had, so calling an overload on a populated target merges rather than
 * replaces.
 */
using System;
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.ImportExport.LandXML12;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;

namespace Autodesk.Gis.Map.Survey.Extension
{
    public abstract partial class LandXmlUpdater
    {
        /// <summary>
        /// Copies a LandXML 1.2 CgPoint into a SurveyPointIo. Optional value-type fields are read
        /// only when their Specified flag is true and reference fields only when non-null, so unset
        /// schema fields never overwrite the target with default values. The Points array is read
        /// by position: index 0 goes to Y, 1 to X and 2 to Z, so a two-element array {100.0, 200.0}
        /// sets Y = 100 and X = 200 and leaves Z as it was.
        /// </summary>
        public static void UpdateFromTo(CgPoint fromObject, SurveyPointIo toObject)
        {
            // The two uncertainty values are value types, so their Specified flags, not a null
            // test, decide whether the target is touched.
            if (fromObject.positionalUncertainitySpecified) {
                toObject.PositionalUncertainity = fromObject.positionalUncertainity;
            }
            
            if (fromObject.localUncertainitySpecified) {
                toObject.LocalUncertainity = fromObject.localUncertainity;
            }
            
            // The survey order fields are references and are copied whenever present; an absent
            // one leaves the target's current order in place.
            if (fromObject.surveyVerticalOrder != null) {
                toObject.SurveyVerticalOrder = fromObject.surveyVerticalOrder;
            }
            
            if (fromObject.surveyHorizontalOrder != null) {
                toObject.SurveyHorizontalOrder = fromObject.surveyHorizontalOrder;
            }
            
            // surveyPointType is a single scratch slot reused for every conversion in this method;
            // here the schema pntSurv value is turned into the string that SurveyPointType holds,
            // and a null result from the converter leaves SurveyPointType unchanged.
            object surveyPointType = null;
            if (fromObject.pntSurvSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.pntSurv);
            
                if (surveyPointType != null) {
                    toObject.SurveyPointType = (System.String)surveyPointType;
                }
            }

            if (fromObject.surveyOrder != null) {
                toObject.SurveyOrder = fromObject.surveyOrder;
            }
            
            // The three standard errors each have their own Specified flag, so any one of them can
            // be copied without the others.
            if (fromObject.elevationStdErrorSpecified) {
                toObject.ElevationStdError = fromObject.elevationStdError;
            }
            
            if (fromObject.eastingStdErrorSpecified) {
                toObject.EastingStdError = fromObject.eastingStdError;
            }
            
            if (fromObject.northingStdErrorSpecified) {
                toObject.NorthingStdError = fromObject.northingStdError;
            }

            // zoneNumber has no Specified flag, so it is converted on every call; the schema text
            // is turned into an Int16, and ZoneNumber is written only when the converter returns a
            // value.
            surveyPointType = null;
            surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.Int16), fromObject.zoneNumber);
            
            if (surveyPointType != null) {
                toObject.ZoneNumber = (System.Int16)surveyPointType;
            }

            if (fromObject.longitudeSpecified) {
                toObject.Longitude = fromObject.longitude;
            }
            
            if (fromObject.latitudeSpecified) {
                toObject.Latitude = fromObject.latitude;
            }
            
            surveyPointType = null;
            // determinedTimeStamp is held as text on the schema side and becomes a DateTime here;
            // the cast is reached only after a non-null conversion result.
            if (fromObject.determinedTimeStampSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.DateTime), fromObject.determinedTimeStamp);
            
                if (surveyPointType != null) {
                    toObject.DeterminedTimeStamp = (System.DateTime)surveyPointType;
                }
            }

            surveyPointType = null;
            // The schema role value is converted to the string stored in RoleType, under the same
            // Specified and null rules as pntSurv above.
            if (fromObject.roleSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.role);
            
                if (surveyPointType != null) {
                    toObject.RoleType = (System.String)surveyPointType;
                }
            }

            surveyPointType = null;
            // timeStamp follows the same text-to-DateTime path as determinedTimeStamp, with its
            // own Specified flag.
            if (fromObject.timeStampSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.DateTime), fromObject.timeStamp);
            
                if (surveyPointType != null) {
                    toObject.TimeStamp = (System.DateTime)surveyPointType;
                }
            }

            surveyPointType = null;
            // DTMAttribute is a schema-typed value on the CgPoint side and a string on the Io
            // side, so it is converted rather than assigned.
            if (fromObject.DTMAttributeSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.DTMAttribute);
            
                if (surveyPointType != null) {
                    toObject.DTMAttribute = (System.String)surveyPointType;
                }
            }

            surveyPointType = null;
            // state is converted to the string State holds; an unset flag or a null conversion
            // result leaves State untouched.
            if (fromObject.stateSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.state);
            
                if (surveyPointType != null) {
                    toObject.State = (System.String)surveyPointType;
                }
            }

            // The four text identifiers are copied only when non-null, so an empty schema element
            // that still deserialised to a string would be copied, while a missing one is not.
            if (fromObject.code != null) {
                toObject.Code = fromObject.code;
            }
            
            if (fromObject.desc != null) {
                toObject.Description = fromObject.desc;
            }
            
            if (fromObject.name != null) {
                toObject.Name = fromObject.name;
            }
            
            if (fromObject.oID != null) {
                toObject.OriginalObjectId = fromObject.oID;
            }

            // Each coordinate is guarded by the array length, so a point carrying only one or two
            // ordinates leaves the remaining target coordinates unchanged instead of indexing past
            // the end.
            if (((Point)fromObject).Points.Length > 0) {
                toObject.Y = ((Point)fromObject).Points[0];
            }
            
            if (((Point)fromObject).Points.Length > 1) {
                toObject.X = ((Point)fromObject).Points[1];
            }
            
            if (((Point)fromObject).Points.Length > 2) {
                toObject.Z = ((Point)fromObject).Points[2];
            }
        }

        /// <summary>
        /// Copies a SurveyPointIo into a LandXML 1.2 CgPoint, testing each property with IsNull
        /// before reading it. Each string passed to IsNull matches the property read in the same
        /// block, so the two must change together. Value-type fields get their Specified flag set
        /// alongside the value, which is the flag the opposite overload reads back. Coordinates are
        /// written by position into the target's Points array, growing it when it is too short.
        /// </summary>
        public static void UpdateFromTo(SurveyPointIo fromObject, CgPoint toObject)
        {
            // A reference point that has a name is written only as pntRef holding that name; every
            // other field, coordinates included, is skipped and keeps whatever the target already
            // held. A reference point whose Name is null falls through to the full copy below.
            if (fromObject.IsReferencePoint && !fromObject.IsNull("Name"))
            {
                ((PointType)toObject).pntRef = fromObject.Name;
            }
            else {
                if (!fromObject.IsNull("PositionalUncertainity"))
                {
                    // Value and flag are set together; setting the value without its flag would
                    // leave the field marked as unset on the LandXML side.
                    toObject.positionalUncertainity = fromObject.PositionalUncertainity;
                    toObject.positionalUncertainitySpecified = true;
                }
            
                if (!fromObject.IsNull("LocalUncertainity"))
                {
                    toObject.localUncertainity = fromObject.LocalUncertainity;
                    toObject.localUncertainitySpecified = true;
                }
            
                // The order fields are references on the CgPoint, so they need no Specified flag.
                if (!fromObject.IsNull("SurveyVerticalOrder"))
                {
                    toObject.surveyVerticalOrder = fromObject.SurveyVerticalOrder;
                }
            
                if (!fromObject.IsNull("SurveyHorizontalOrder"))
                {
                    toObject.surveyHorizontalOrder = fromObject.SurveyHorizontalOrder;
                }

                // SurveyPointType text is converted to survPntType; pntSurvSpecified is raised
                // only when the conversion produced a value, so a string the converter answers
                // with null leaves pntSurv and its flag as they were.
                if (!fromObject.IsNull("SurveyPointType"))
                {
                    object surveyPointType = null;
                    surveyPointType = UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.survPntType), fromObject.SurveyPointType);
            
                    if (surveyPointType != null) {
                        toObject.pntSurv = (Autodesk.Gis.Map.Survey.ImportExport.LandXML12.survPntType)surveyPointType;
                        toObject.pntSurvSpecified = true;
                    }
                }
            
                if (!fromObject.IsNull("SurveyOrder"))
                {
                    toObject.surveyOrder = fromObject.SurveyOrder;
                }
            
                // The standard errors, and the fields below reached the same way, are written
                // through the PointType view of the target, each with its own Specified flag.
                if (!fromObject.IsNull("ElevationStdError"))
                {
                    ((PointType)toObject).elevationStdError = fromObject.ElevationStdError;
                    ((PointType)toObject).elevationStdErrorSpecified = true;
                }
            
                if (!fromObject.IsNull("EastingStdError"))
                {
                    ((PointType)toObject).eastingStdError = fromObject.EastingStdError;
                    ((PointType)toObject).eastingStdErrorSpecified = true;
                }
            
                if (!fromObject.IsNull("NorthingStdError"))
                {
                    ((PointType)toObject).northingStdError = fromObject.NorthingStdError;
                    ((PointType)toObject).northingStdErrorSpecified = true;
                }

                // ZoneNumber goes from Int16 back to text, and zoneNumber carries no flag to set.
                if (!fromObject.IsNull("ZoneNumber"))
                {
                    object surveyPointType = null;
                    surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.ZoneNumber);
            
                    if (surveyPointType != null) {
                        toObject.zoneNumber = (System.String)surveyPointType;
                    }
                }
            
                if (!fromObject.IsNull("Longitude"))
                {
                    ((PointType)toObject).longitude = fromObject.Longitude;
                    ((PointType)toObject).longitudeSpecified = true;
                }
            
                if (!fromObject.IsNull("Latitude"))
                {
                    ((PointType)toObject).latitude = fromObject.Latitude;
                    ((PointType)toObject).latitudeSpecified = true;
                }
            
                // DeterminedTimeStamp is turned from DateTime into the text the schema field
                // holds; the flag is raised only after a successful conversion.
                if (!fromObject.IsNull("DeterminedTimeStamp"))
                {
                    object surveyPointType = null;
                    surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.DeterminedTimeStamp);
            
                    if (surveyPointType != null) {
                        ((PointType)toObject).determinedTimeStamp = (System.String)surveyPointType;
                        ((PointType)toObject).determinedTimeStampSpecified = true;
                    }
                }

                // RoleType text becomes a surveyRoleType; a null conversion result leaves both
                // role and roleSpecified unchanged.
                if (!fromObject.IsNull("RoleType"))
                {
                    object surveyPointType = null;
                    surveyPointType = UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.surveyRoleType), fromObject.RoleType);
            
                    if (surveyPointType != null) {
                        ((PointType)toObject).role = (Autodesk.Gis.Map.Survey.ImportExport.LandXML12.surveyRoleType)surveyPointType;
                        ((PointType)toObject).roleSpecified = true;
                    }
                }
            
                // TimeStamp uses the same DateTime-to-text path as DeterminedTimeStamp, with its
                // own flag.
                if (!fromObject.IsNull("TimeStamp"))
                {
                    object surveyPointType = null;
                    surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.TimeStamp);
            
                    if (surveyPointType != null) {
                        ((PointType)toObject).timeStamp = (System.String)surveyPointType;
                        ((PointType)toObject).timeStampSpecified = true;
                    }
                }
            
                // DTMAttribute text is converted to DTMAttributeType before it can be stored on
                // the schema object.
                if (!fromObject.IsNull("DTMAttribute"))
                {
                    object surveyPointType = null;
                    surveyPointType = UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.DTMAttributeType), fromObject.DTMAttribute);
            
                    if (surveyPointType != null) {
                        ((PointType)toObject).DTMAttribute = (Autodesk.Gis.Map.Survey.ImportExport.LandXML12.DTMAttributeType)surveyPointType;
                        ((PointType)toObject).DTMAttributeSpecified = true;
                    }
                }

                // State text is converted to stateType, and stateSpecified follows the success of
                // that conversion.
                if (!fromObject.IsNull("State"))
                {
                    object surveyPointType = null;
                    surveyPointType = UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.stateType), fromObject.State);
            
                    if (surveyPointType != null) {
                        ((PointType)toObject).state = (Autodesk.Gis.Map.Survey.ImportExport.LandXML12.stateType)surveyPointType;
                        ((PointType)toObject).stateSpecified = true;
                    }
                }
            
                // Code, Description, Name and OriginalObjectId are reference fields copied as they
                // are, with no conversion or flag.
                if (!fromObject.IsNull("Code"))
                {
                    ((PointType)toObject).code = fromObject.Code;
                }
            
                if (!fromObject.IsNull("Description"))
                {
                    ((PointType)toObject).desc = fromObject.Description;
                }
            
                if (!fromObject.IsNull("Name"))
                {
                    ((PointType)toObject).name = fromObject.Name;
                }
            
                if (!fromObject.IsNull("OriginalObjectId"))
                {
                    toObject.oID = fromObject.OriginalObjectId;
                }
            
                // Writing Y needs Points to have at least one slot; a shorter array is replaced by
                // a new one-element array, while an array that is already long enough is updated
                // in place.
                if (!fromObject.IsNull("Y"))
                {
                    double[] points = ((Point)toObject).Points;
                    if (points.Length < 1)
                    {
                        double[] array = new double[1];
                        points.CopyTo(array, 0);
                        array[0] = fromObject.Y;
                        ((Point)toObject).Points = array;
                    }
                    else
                    {
                        points[0] = fromObject.Y;
                    }
                }
            
                // X lives at index 1. Example: Points empty, Y null and X = 5 gives new double[2]
                // {0, 5}, so index 0 holds the default 0.0 rather than being absent.
                if (!fromObject.IsNull("X"))
                {
                    double[] points = ((Point)toObject).Points;
                    if (points.Length < 2)
                    {
                        // CopyTo carries existing ordinates across before the new one is stored,
                        // so {7} with X = 3 becomes {7, 3}.
                        double[] array = new double[2];
                        points.CopyTo(array, 0);
                        array[1] = fromObject.X;
                        ((Point)toObject).Points = array;
                    }
                    else
                    {
                        points[1] = fromObject.X;
                    }
                }
            
                // Z lives at index 2; starting from an empty array with Y, X and Z all set, the
                // array grows to lengths 1, 2 and 3 in turn, each step copying the previous
                // values.
                if (!fromObject.IsNull("Z"))
                {
                    double[] points = ((Point)toObject).Points;
                    if (points.Length < 3)
                    {
                        double[] array = new double[3];
                        points.CopyTo(array, 0);
                        array[2] = fromObject.Z;
                        ((Point)toObject).Points = array;
                    }
                    else
                    {
                        // A long enough array is written in place, so any extra ordinates beyond
                        // index 2 are kept.
                        points[2] = fromObject.Z;
                    }
                }
            }
        }

        /// <summary>
        /// Copies a LandXML 1.0 Application record into a SurveyApplicationIo; the five text fields
        /// move only when non-null, and the time stamp only when its Specified flag is true.
        /// </summary>
        public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.LandXML10.Application fromObject, SurveyApplicationIo toObject)
        {
            if (fromObject.desc != null) {
                toObject.Description = fromObject.desc;
            }
            
            if (fromObject.name != null) {
                toObject.Name = fromObject.name;
            }
            
            if (fromObject.manufacturer != null) {
                toObject.Manufacturer = fromObject.manufacturer;
            }
            
            if (fromObject.manufacturerURL != null) {
                toObject.ManufacturerUrl = fromObject.manufacturerURL;
            }
            
            if (fromObject.version != null) {
                toObject.VersionInfo = fromObject.version;
            }

            // timeStamp is text on the schema object and is converted to DateTime; a null
            // conversion result leaves the target's TimeStamp as it was.
            object surveyPointType = null;
            if (fromObject.timeStampSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.DateTime), fromObject.timeStamp);
            
                if (surveyPointType != null) {
                    toObject.TimeStamp = (System.DateTime)surveyPointType;
                }
            }
        }

        /// <summary>
        /// Copies a SurveyApplicationIo into a LandXML 1.0 Application, reading each property only
        /// when IsNull reports it as set.
        /// </summary>
        public static void UpdateFromTo(SurveyApplicationIo fromObject, Autodesk.Gis.Map.Survey.ImportExport.LandXML10.Application toObject)
        {
            if (!fromObject.IsNull("Description"))
            {
                toObject.desc = fromObject.Description;
            }
            
            if (!fromObject.IsNull("Name"))
            {
                toObject.name = fromObject.Name;
            }
            
            if (!fromObject.IsNull("Manufacturer"))
            {
                toObject.manufacturer = fromObject.Manufacturer;
            }
            
            if (!fromObject.IsNull("ManufacturerUrl"))
            {
                toObject.manufacturerURL = fromObject.ManufacturerUrl;
            }
            
            if (!fromObject.IsNull("VersionInfo"))
            {
                toObject.version = fromObject.VersionInfo;
            }

            // TimeStamp is turned from DateTime into text, and timeStampSpecified is raised only
            // when that conversion returned a value.
            if (!fromObject.IsNull("TimeStamp"))
            {
                object surveyPointType = null;
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.TimeStamp);
            
                if (surveyPointType != null) {
                    toObject.timeStamp = (System.String)surveyPointType;
                    toObject.timeStampSpecified = true;
                }
            }
        }

        /// <summary>
        /// Copies a LandXML 1.1 Application into a SurveyApplicationIo with the same field set and
        /// rules as the 1.0 overload.
        /// </summary>
        public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.LandXML11.Application fromObject, SurveyApplicationIo toObject)
        {
            if (fromObject.desc != null) {
                toObject.Description = fromObject.desc;
            }
            
            if (fromObject.name != null) {
                toObject.Name = fromObject.name;
            }
            
            if (fromObject.manufacturer != null) {
                toObject.Manufacturer = fromObject.manufacturer;
            }
            
            if (fromObject.manufacturerURL != null) {
                toObject.ManufacturerUrl = fromObject.manufacturerURL;
            }
            
            if (fromObject.version != null) {
                toObject.VersionInfo = fromObject.version;
            }

            // The 1.1 time stamp is converted to DateTime exactly as for 1.0, guarded by its
            // Specified flag and the null check.
            object surveyPointType = null;
            if (fromObject.timeStampSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.DateTime), fromObject.timeStamp);
            
                if (surveyPointType != null) {
                    toObject.TimeStamp = (System.DateTime)surveyPointType;
                }
            }
        }

        /// <summary>
        /// Copies a SurveyApplicationIo into a LandXML 1.1 Application; the rules match the 1.0
        /// export overload field for field.
        /// </summary>
        public static void UpdateFromTo(SurveyApplicationIo fromObject, Autodesk.Gis.Map.Survey.ImportExport.LandXML11.Application toObject)
        {
            if (!fromObject.IsNull("Description"))
            {
                toObject.desc = fromObject.Description;
            }
            
            if (!fromObject.IsNull("Name"))
            {
                toObject.name = fromObject.Name;
            }
            
            if (!fromObject.IsNull("Manufacturer"))
            {
                toObject.manufacturer = fromObject.Manufacturer;
            }
            
            if (!fromObject.IsNull("ManufacturerUrl"))
            {
                toObject.manufacturerURL = fromObject.ManufacturerUrl;
            }
            
            if (!fromObject.IsNull("VersionInfo"))
            {
                toObject.version = fromObject.VersionInfo;
            }

            // The flag is set only after a non-null conversion, so a failed conversion leaves the
            // previous timeStamp and flag in place.
            if (!fromObject.IsNull("TimeStamp"))
            {
                object surveyPointType = null;
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.TimeStamp);
            
                if (surveyPointType != null) {
                    toObject.timeStamp = (System.String)surveyPointType;
                    toObject.timeStampSpecified = true;
                }
            }
        }

        /// <summary>
        /// Copies a LandXML 1.2 Application into a SurveyApplicationIo; only the schema class
        /// differs from the 1.0 and 1.1 overloads.
        /// </summary>
        public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.Application fromObject, SurveyApplicationIo toObject)
        {
            if (fromObject.desc != null) {
                toObject.Description = fromObject.desc;
            }
            
            if (fromObject.name != null) {
                toObject.Name = fromObject.name;
            }
            
            if (fromObject.manufacturer != null) {
                toObject.Manufacturer = fromObject.manufacturer;
            }
            
            if (fromObject.manufacturerURL != null) {
                toObject.ManufacturerUrl = fromObject.manufacturerURL;
            }
            
            if (fromObject.version != null) {
                toObject.VersionInfo = fromObject.version;
            }

            // Same conversion of the text time stamp to DateTime, skipped when the flag is false
            // or the converter returns null.
            object surveyPointType = null;
            if (fromObject.timeStampSpecified) {
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.DateTime), fromObject.timeStamp);
            
                if (surveyPointType != null) {
                    toObject.TimeStamp = (System.DateTime)surveyPointType;
                }
            }
        }

        /// <summary>
        /// Copies a SurveyApplicationIo into a LandXML 1.2 Application under the same rules as the
        /// other export overloads.
        /// </summary>
        public static void UpdateFromTo(SurveyApplicationIo fromObject, Autodesk.Gis.Map.Survey.ImportExport.LandXML12.Application toObject)
        {
            if (!fromObject.IsNull("Description"))
            {
                toObject.desc = fromObject.Description;
            }
            
            if (!fromObject.IsNull("Name"))
            {
                toObject.name = fromObject.Name;
            }
            
            if (!fromObject.IsNull("Manufacturer"))
            {
                toObject.manufacturer = fromObject.Manufacturer;
            }
            
            if (!fromObject.IsNull("ManufacturerUrl"))
            {
                toObject.manufacturerURL = fromObject.ManufacturerUrl;
            }
            
            if (!fromObject.IsNull("VersionInfo"))
            {
                toObject.version = fromObject.VersionInfo;
            }

            // TimeStamp becomes text before storage, with timeStampSpecified raised only on a
            // non-null result.
            if (!fromObject.IsNull("TimeStamp"))
            {
                object surveyPointType = null;
                surveyPointType = UnivTypeConverter.ConvertToType(typeof(System.String), fromObject.TimeStamp);
            
                if (surveyPointType != null) {
                    toObject.timeStamp = (System.String)surveyPointType;
                    toObject.timeStampSpecified = true;
                }
            }
        }

        /// <summary>
        /// Copies a LandXML 1.0 CoordinateSystem into a SurveyCoordinateSystemIo. The names and
        /// datums are references and move only when non-null; rotationAngle is the one value-type
        /// field and moves only when its Specified flag is true. None of these fields need
        /// conversion, so each is assigned directly.
        /// </summary>
        public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.LandXML10.CoordinateSystem fromObject, SurveyCoordinateSystemIo toObject)
        {
            if (fromObject.compoundCoordinateSystemName != null) {
                toObject.CompoundCoordSysName = fromObject.compoundCoordinateSystemName;
            }
            
            if (fromObject.datum != null) {
                toObject.Datum = fromObject.datum;
            }
            
            if (fromObject.desc != null) {
                toObject.Description = fromObject.desc;
            }
            
            if (fromObject.ellipsoidName != null) {
                toObject.EllipsoidName = fromObject.ellipsoidName;
            }
            
            if (fromObject.fileLocation != null) {
                toObject.FileLocation = fromObject.fileLocation;
            }
            
            if (fromObject.fittedCoordinateSystemName != null) {
                toObject.FittedCoordSysName = fromObject.fittedCoordinateSystemName;
            }
            
            if (fromObject.geocentricCoordinateSystemName != null) {
                toObject.GeocentricCoordSysName = fromObject.geocentricCoordinateSystemName;
            }
            
            if (fromObject.geographicCoordinateSystemName != null) {
                toObject.GeographicCoordSysName = fromObject.geographicCoordinateSystemName;
            }
            
            if (fromObject.horizontalCoordinateSystemName != null) {
                toObject.HorizontalCoordSysName = fromObject.horizontalCoordinateSystemName;
            }
            
            if (fromObject.horizontalDatum != null) {
                toObject.HorizontalDatum = fromObject.horizontalDatum;
            }
            
            if (fromObject.localCoordinateSystemName != null) {
                toObject.LocalCoordSysName = fromObject.localCoordinateSystemName;
            }
            
            if (fromObject.name != null) {
                toObject.Name = fromObject.name;
            }
            
            if (fromObject.projectedCoordinateSystemName != null) {
                toObject.ProjectedCoordSysName = fromObject.projectedCoordinateSystemName;
            }
            
            if (fromObject.verticalCoordinateSystemName != null) {
                toObject.VerticalCoordSysName = fromObject.verticalCoordinateSystemName;
            }

            // rotationAngle is read only when flagged, so an unset angle never overwrites the
            // target with the type's default.
            if (fromObject.rotationAngleSpecified) {
                toObject.RotationAngle = fromObject.rotationAngle;
            }
            
            if (fromObject.verticalDatum != null) {
                toObject.VerticalDatum = fromObject.verticalDatum;
            }
        }

        /// <summary>
        /// Copies a SurveyCoordinateSystemIo into a LandXML 1.0 CoordinateSystem, reading each
        /// property only when IsNull reports it as set.
        /// </summary>
        public static void UpdateFromTo(SurveyCoordinateSystemIo fromObject, Autodesk.Gis.Map.Survey.ImportExport.LandXML10.CoordinateSystem toObject)
        {
            if (!fromObject.IsNull("CompoundCoordSysName"))
            {
                toObject.compoundCoordinateSystemName = fromObject.CompoundCoordSysName;
            }
            
            if (!fromObject.IsNull("Datum"))
            {
                toObject.datum = fromObject.Datum;
            }
            
            if (!fromObject.IsNull("Description"))
            {
                toObject.desc = fromObject.Description;
            }
            
            if (!fromObject.IsNull("EllipsoidName"))
            {
                toObject.ellipsoidName = fromObject.EllipsoidName;
            }
            
            if (!fromObject.IsNull("FileLocation"))
            {
                toObject.fileLocation = fromObject.FileLocation;
            }
            
            if (!fromObject.IsNull("FittedCoordSysName"))
            {
                toObject.fittedCoordinateSystemName = fromObject.FittedCoordSysName;
            }
            
            if (!fromObject.IsNull("GeocentricCoordSysName"))
            {
                toObject.geocentricCoordinateSystemName = fromObject.GeocentricCoordSysName;
            }
            
            if (!fromObject.IsNull("GeographicCoordSysName"))
            {
                toObject.geographicCoordinateSystemName = fromObject.GeographicCoordSysName;
            }
            
            if (!fromObject.IsNull("HorizontalCoordSysName"))
            {
                toObject.horizontalCoordinateSystemName = fromObject.HorizontalCoordSysName;
            }
            
            if (!fromObject.IsNull("HorizontalDatum"))
            {
                toObject.horizontalDatum = fromObject.HorizontalDatum;
            }
            
            if (!fromObject.IsNull("LocalCoordSysName"))
            {
                toObject.localCoordinateSystemName = fromObject.LocalCoordSysName;
            }
            
            if (!fromObject.IsNull("Name"))
            {
                toObject.name = fromObject.Name;
            }
            
            if (!fromObject.IsNull("ProjectedCoordSysName"))
            {
                toObject.projectedCoordinateSystemName = fromObject.ProjectedCoordSysName;
            }
            
            if (!fromObject.IsNull("VerticalCoordSysName"))
            {
                toObject.verticalCoordinateSystemName = fromObject.VerticalCoordSysName;
            }

            // RotationAngle is the only field here that needs its Specified flag raised, because
            // it is the only value type among them.
            if (!fromObject.IsNull("RotationAngle"))
            {
                toObject.rotationAngle = fromObject.RotationAngle;
                toObject.rotationAngleSpecified = true;
            }
            
            if (!fromObject.IsNull("VerticalDatum"))
            {
                toObject.verticalDatum = fromObject.VerticalDatum;
            }
        }

        /// <summary>
        /// Copies a LandXML 1.1 CoordinateSystem into a SurveyCoordinateSystemIo; the rules are
        /// those of the 1.0 import, and this schema class also supplies epsgCode and ogcWktCode.
        /// </summary>
        public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.LandXML11.CoordinateSystem fromObject, SurveyCoordinateSystemIo toObject)
        {
            if (fromObject.compoundCoordinateSystemName != null) {
                toObject.CompoundCoordSysName = fromObject.compoundCoordinateSystemName;
            }
            
            if (fromObject.datum != null) {
                toObject.Datum = fromObject.datum;
            }
            
            if (fromObject.desc != null) {
                toObject.Description = fromObject.desc;
            }
            
            if (fromObject.ellipsoidName != null) {
                toObject.EllipsoidName = fromObject.ellipsoidName;
            }
            
            // epsgCode is a reference field, copied only when present and without conversion.
            if (fromObject.epsgCode != null) {
                toObject.EpsgCode = fromObject.epsgCode;
            }
            
            if (fromObject.fileLocation != null) {
                toObject.FileLocation = fromObject.fileLocation;
            }
            
            if (fromObject.fittedCoordinateSystemName != null) {
                toObject.FittedCoordSysName = fromObject.fittedCoordinateSystemName;
            }
            
            if (fromObject.geocentricCoordinateSystemName != null) {
                toObject.GeocentricCoordSysName = fromObject.geocentricCoordinateSystemName;
            }
            
            if (fromObject.geographicCoordinateSystemName != null) {
                toObject.GeographicCoordSysName = fromObject.geographicCoordinateSystemName;
            }
            
            if (fromObject.horizontalCoordinateSystemName != null) {
                toObject.HorizontalCoordSysName = fromObject.horizontalCoordinateSystemName;
            }
            
            if (fromObject.horizontalDatum != null) {
                toObject.HorizontalDatum = fromObject.horizontalDatum;
            }
            
            if (fromObject.localCoordinateSystemName != null) {
                toObject.LocalCoordSysName = fromObject.localCoordinateSystemName;
            }
            
            if (fromObject.name != null) {
                toObject.Name = fromObject.name;
            }
            
            // ogcWktCode is likewise copied as it is whenever non-null.
            if (fromObject.ogcWktCode != null) {
                toObject.OgcWktCode = fromObject.ogcWktCode;
            }
            
            if (fromObject.projectedCoordinateSystemName != null) {
                toObject.ProjectedCoordSysName = fromObject.projectedCoordinateSystemName;
            }
            
            if (fromObject.verticalCoordinateSystemName != null) {
                toObject.VerticalCoordSysName = fromObject.verticalCoordinateSystemName;
            }

            // As in the 1.0 import, the rotation angle depends on its flag rather than on a null
            // test.
            if (fromObject.rotationAngleSpecified) {
                toObject.RotationAngle = fromObject.rotationAngle;
            }
            
            if (fromObject.verticalDatum != null) {
                toObject.VerticalDatum = fromObject.verticalDatum;
            }
        }
    }
}
