/*
 * Copies field values between the internal survey IO objects and the generated classes of three
 * LandXML schema versions, covering coordinate systems, field notes, GPS antenna details, GPS
 * receiver details and instrument details. Each UpdateFromTo overload copies in one direction: the
 * first parameter is the source and the second is the destination, so the order of the arguments
 * chooses import or export. Every assignment is guarded, so a member that is absent in the source
 * leaves the destination's member as it was. These calls therefore merge into an existing object
 * rather than replace it. On export, each value-type member is written together with its Specified
 * flag; on import, a value-type member is read only when that flag is true.
 */
using Autodesk.Gis.Map.Survey.ImportExport;
using LandXML10 = Autodesk.Gis.Map.Survey.ImportExport.LandXML10;
using LandXML11 = Autodesk.Gis.Map.Survey.ImportExport.LandXML11;
using LandXML12 = Autodesk.Gis.Map.Survey.ImportExport.LandXML12;

namespace Autodesk.Gis.Map.Survey.Extension
{
    public abstract partial class LandXmlUpdater
    {
        /// <summary>
        /// Exports an internal coordinate system into a LandXML11 CoordinateSystem. Only members
        /// that the internal object reports as non-null are written. Any member the XML object
        /// already holds is kept when the internal one is null. For example, if xmlClass.datum is
        /// already set and internalClass.IsNull("Datum") is true, the old datum survives the call
        /// unchanged.
        /// </summary>
        public static void UpdateFromTo(SurveyCoordinateSystemIo internalClass, LandXML11.CoordinateSystem xmlClass)
        {
            // IsNull receives the property name as a string literal. If a property is renamed,
            // this literal and its many siblings below must be updated by hand, because the
            // compiler cannot link the string to the property.
            if (!internalClass.IsNull("CompoundCoordSysName"))
                xmlClass.compoundCoordinateSystemName = internalClass.CompoundCoordSysName;
            if (!internalClass.IsNull("Datum"))
                xmlClass.datum = internalClass.Datum;
            // The internal Description maps to the XML member desc. The names differ on the two
            // sides, so search by both spellings when tracing this value.
            if (!internalClass.IsNull("Description"))
                xmlClass.desc = internalClass.Description;
            if (!internalClass.IsNull("EllipsoidName"))
                xmlClass.ellipsoidName = internalClass.EllipsoidName;
            if (!internalClass.IsNull("EpsgCode"))
                xmlClass.epsgCode = internalClass.EpsgCode;
            if (!internalClass.IsNull("FileLocation"))
                xmlClass.fileLocation = internalClass.FileLocation;
            if (!internalClass.IsNull("FittedCoordSysName"))
                xmlClass.fittedCoordinateSystemName = internalClass.FittedCoordSysName;
            if (!internalClass.IsNull("GeocentricCoordSysName"))
                xmlClass.geocentricCoordinateSystemName = internalClass.GeocentricCoordSysName;
            if (!internalClass.IsNull("GeographicCoordSysName"))
                xmlClass.geographicCoordinateSystemName = internalClass.GeographicCoordSysName;
            if (!internalClass.IsNull("HorizontalCoordSysName"))
                xmlClass.horizontalCoordinateSystemName = internalClass.HorizontalCoordSysName;
            if (!internalClass.IsNull("HorizontalDatum"))
                xmlClass.horizontalDatum = internalClass.HorizontalDatum;
            if (!internalClass.IsNull("LocalCoordSysName"))
                xmlClass.localCoordinateSystemName = internalClass.LocalCoordSysName;
            if (!internalClass.IsNull("Name"))
                xmlClass.name = internalClass.Name;
            if (!internalClass.IsNull("OgcWktCode"))
                xmlClass.ogcWktCode = internalClass.OgcWktCode;
            if (!internalClass.IsNull("ProjectedCoordSysName"))
                xmlClass.projectedCoordinateSystemName = internalClass.ProjectedCoordSysName;
            if (!internalClass.IsNull("VerticalCoordSysName"))
                xmlClass.verticalCoordinateSystemName = internalClass.VerticalCoordSysName;
            // RotationAngle is the only value-type member of the coordinate system, so it is the
            // only one here that needs a Specified flag.
            if (!internalClass.IsNull("RotationAngle"))
            {
                // The value and its flag are set together. If the flag were left false, the XML
                // side would treat the angle as absent even though a value was assigned.
                xmlClass.rotationAngle = internalClass.RotationAngle;
                xmlClass.rotationAngleSpecified = true;
            }
            if (!internalClass.IsNull("VerticalDatum"))
                xmlClass.verticalDatum = internalClass.VerticalDatum;
        }

        /// <summary>
        /// Imports a LandXML12 CoordinateSystem into the internal object, mirroring the export
        /// overloads member for member. Each string member is copied only when it is not null. A
        /// missing attribute therefore never clears a value the internal object already holds. For
        /// example, if xmlClass.ogcWktCode is null, the internal OgcWktCode keeps whatever it had
        /// before the call.
        /// </summary>
        public static void UpdateFromTo(LandXML12.CoordinateSystem xmlClass, SurveyCoordinateSystemIo internalClass)
        {
            // The null test treats an absent XML value as "not present". An empty string is not
            // null, so an empty string from the XML is copied and overwrites the internal value.
            if (!Equals(xmlClass.compoundCoordinateSystemName, null))
                internalClass.CompoundCoordSysName = xmlClass.compoundCoordinateSystemName;
            if (!Equals(xmlClass.datum, null))
                internalClass.Datum = xmlClass.datum;
            if (!Equals(xmlClass.desc, null))
                internalClass.Description = xmlClass.desc;
            if (!Equals(xmlClass.ellipsoidName, null))
                internalClass.EllipsoidName = xmlClass.ellipsoidName;
            if (!Equals(xmlClass.epsgCode, null))
                internalClass.EpsgCode = xmlClass.epsgCode;
            if (!Equals(xmlClass.fileLocation, null))
                internalClass.FileLocation = xmlClass.fileLocation;
            if (!Equals(xmlClass.fittedCoordinateSystemName, null))
                internalClass.FittedCoordSysName = xmlClass.fittedCoordinateSystemName;
            if (!Equals(xmlClass.geocentricCoordinateSystemName, null))
                internalClass.GeocentricCoordSysName = xmlClass.geocentricCoordinateSystemName;
            if (!Equals(xmlClass.geographicCoordinateSystemName, null))
                internalClass.GeographicCoordSysName = xmlClass.geographicCoordinateSystemName;
            if (!Equals(xmlClass.horizontalCoordinateSystemName, null))
                internalClass.HorizontalCoordSysName = xmlClass.horizontalCoordinateSystemName;
            if (!Equals(xmlClass.horizontalDatum, null))
                internalClass.HorizontalDatum = xmlClass.horizontalDatum;
            if (!Equals(xmlClass.localCoordinateSystemName, null))
                internalClass.LocalCoordSysName = xmlClass.localCoordinateSystemName;
            if (!Equals(xmlClass.name, null))
                internalClass.Name = xmlClass.name;
            if (!Equals(xmlClass.ogcWktCode, null))
                internalClass.OgcWktCode = xmlClass.ogcWktCode;
            if (!Equals(xmlClass.projectedCoordinateSystemName, null))
                internalClass.ProjectedCoordSysName = xmlClass.projectedCoordinateSystemName;
            if (!Equals(xmlClass.verticalCoordinateSystemName, null))
                internalClass.VerticalCoordSysName = xmlClass.verticalCoordinateSystemName;
            // The angle is a value type and cannot be null, so the Specified flag is the only
            // signal that it was present. A rotationAngle of 0 with the flag false is skipped
            // rather than copied as zero.
            if (xmlClass.rotationAngleSpecified)
                internalClass.RotationAngle = xmlClass.rotationAngle;
            if (!Equals(xmlClass.verticalDatum, null))
                internalClass.VerticalDatum = xmlClass.verticalDatum;
        }

        /// <summary>
        /// Exports to the LandXML12 CoordinateSystem with exactly the same member mapping and
        /// guards as the LandXML11 export above. A change to one mapping usually needs the same
        /// change in both overloads and in the LandXML12 import.
        /// </summary>
        public static void UpdateFromTo(SurveyCoordinateSystemIo internalClass, LandXML12.CoordinateSystem xmlClass)
        {
            if (!internalClass.IsNull("CompoundCoordSysName"))
                xmlClass.compoundCoordinateSystemName = internalClass.CompoundCoordSysName;
            if (!internalClass.IsNull("Datum"))
                xmlClass.datum = internalClass.Datum;
            if (!internalClass.IsNull("Description"))
                xmlClass.desc = internalClass.Description;
            if (!internalClass.IsNull("EllipsoidName"))
                xmlClass.ellipsoidName = internalClass.EllipsoidName;
            if (!internalClass.IsNull("EpsgCode"))
                xmlClass.epsgCode = internalClass.EpsgCode;
            if (!internalClass.IsNull("FileLocation"))
                xmlClass.fileLocation = internalClass.FileLocation;
            if (!internalClass.IsNull("FittedCoordSysName"))
                xmlClass.fittedCoordinateSystemName = internalClass.FittedCoordSysName;
            if (!internalClass.IsNull("GeocentricCoordSysName"))
                xmlClass.geocentricCoordinateSystemName = internalClass.GeocentricCoordSysName;
            if (!internalClass.IsNull("GeographicCoordSysName"))
                xmlClass.geographicCoordinateSystemName = internalClass.GeographicCoordSysName;
            if (!internalClass.IsNull("HorizontalCoordSysName"))
                xmlClass.horizontalCoordinateSystemName = internalClass.HorizontalCoordSysName;
            if (!internalClass.IsNull("HorizontalDatum"))
                xmlClass.horizontalDatum = internalClass.HorizontalDatum;
            if (!internalClass.IsNull("LocalCoordSysName"))
                xmlClass.localCoordinateSystemName = internalClass.LocalCoordSysName;
            if (!internalClass.IsNull("Name"))
                xmlClass.name = internalClass.Name;
            if (!internalClass.IsNull("OgcWktCode"))
                xmlClass.ogcWktCode = internalClass.OgcWktCode;
            if (!internalClass.IsNull("ProjectedCoordSysName"))
                xmlClass.projectedCoordinateSystemName = internalClass.ProjectedCoordSysName;
            if (!internalClass.IsNull("VerticalCoordSysName"))
                xmlClass.verticalCoordinateSystemName = internalClass.VerticalCoordSysName;
            // As in the LandXML11 export, the rotation angle is written only with its flag. This
            // keeps a null internal angle from showing up as an explicit 0 in the output.
            if (!internalClass.IsNull("RotationAngle"))
            {
                xmlClass.rotationAngle = internalClass.RotationAngle;
                xmlClass.rotationAngleSpecified = true;
            }
            if (!internalClass.IsNull("VerticalDatum"))
                xmlClass.verticalDatum = internalClass.VerticalDatum;
        }

        /// <summary>
        /// Imports a LandXML10 field note. Note is the only member mapped. It is copied only when
        /// non-null, so a note with no text leaves the internal note unchanged.
        /// </summary>
        public static void UpdateFromTo(LandXML10.FieldNote xmlClass, SurveyFieldNoteIo internalClass)
        {
            if (!Equals(xmlClass.Note, null))
                internalClass.Note = xmlClass.Note;
        }

        /// <summary>
        /// Exports the internal note to a LandXML10 FieldNote. When the internal note is null, the
        /// XML note keeps any earlier value.
        /// </summary>
        public static void UpdateFromTo(SurveyFieldNoteIo internalClass, LandXML10.FieldNote xmlClass)
        {
            if (!internalClass.IsNull("Note"))
                xmlClass.Note = internalClass.Note;
        }

        /// <summary>
        /// Same single-member import as the LandXML10 overload, for the LandXML11 FieldNote class.
        /// </summary>
        public static void UpdateFromTo(LandXML11.FieldNote xmlClass, SurveyFieldNoteIo internalClass)
        {
            if (!Equals(xmlClass.Note, null))
                internalClass.Note = xmlClass.Note;
        }

        /// <summary>
        /// Same single-member export as the LandXML10 overload, for the LandXML11 FieldNote class.
        /// </summary>
        public static void UpdateFromTo(SurveyFieldNoteIo internalClass, LandXML11.FieldNote xmlClass)
        {
            if (!internalClass.IsNull("Note"))
                xmlClass.Note = internalClass.Note;
        }

        /// <summary>
        /// Same single-member import, for the LandXML12 FieldNote class.
        /// </summary>
        public static void UpdateFromTo(LandXML12.FieldNote xmlClass, SurveyFieldNoteIo internalClass)
        {
            if (!Equals(xmlClass.Note, null))
                internalClass.Note = xmlClass.Note;
        }

        /// <summary>
        /// Same single-member export, for the LandXML12 FieldNote class. All six field-note
        /// overloads differ only in the XML type they accept.
        /// </summary>
        public static void UpdateFromTo(SurveyFieldNoteIo internalClass, LandXML12.FieldNote xmlClass)
        {
            if (!internalClass.IsNull("Note"))
                xmlClass.Note = internalClass.Note;
        }

        /// <summary>
        /// Imports LandXML10 GPS antenna details. It uses two kinds of guard. The numeric position
        /// and height members are read only when their Specified flag is true. The string members
        /// are read only when they are not null.
        /// </summary>
        public static void UpdateFromTo(LandXML10.GPSAntennaDetails xmlClass, SurveyGPSAntennaDetailsIo internalClass)
        {
            // Reading the value without checking the flag would copy the type's default of 0 for
            // every attribute missing from the file. That would silently place the antenna at zero
            // altitude, latitude or longitude.
            if (xmlClass.altitudeSpecified)
                internalClass.Altitude = xmlClass.altitude;
            // The LandXML10 member is spelled ellipsiodnalHeight, while the internal property is
            // EllipsiodalHeight. These names must be kept exactly as they stand.
            if (xmlClass.ellipsiodnalHeightSpecified)
                internalClass.EllipsiodalHeight = xmlClass.ellipsiodnalHeight;
            if (xmlClass.latitudeSpecified)
                internalClass.Latitude = xmlClass.latitude;
            if (xmlClass.longitudeSpecified)
                internalClass.Longitude = xmlClass.longitude;
            // Manufacturer, model, id and serial number are reference values. For these, null
            // alone marks absence, and no flag is involved.
            if (!Equals(xmlClass.manufacturer, null))
                internalClass.Manufacturer = xmlClass.manufacturer;
            if (!Equals(xmlClass.model, null))
                internalClass.Model = xmlClass.model;
            // The XML id is stored as the internal OriginalId, not as an identity of the internal
            // object. The export overloads write it back to id, so it round-trips unchanged.
            if (!Equals(xmlClass.id, null))
                internalClass.OriginalId = xmlClass.id;
            if (xmlClass.orthometricHeightSpecified)
                internalClass.OrthometricHeight = xmlClass.orthometricHeight;
            if (!Equals(xmlClass.serialNumber, null))
                internalClass.SerialNumber = xmlClass.serialNumber;
        }

        /// <summary>
        /// Exports internal GPS antenna details to LandXML10. It is the mirror of the import above,
        /// with the same members and the same guards in reverse.
        /// </summary>
        public static void UpdateFromTo(SurveyGPSAntennaDetailsIo internalClass, LandXML10.GPSAntennaDetails xmlClass)
        {
            // The value and its Specified flag are assigned as a pair. Setting only the value
            // would leave the attribute marked absent, and setting only the flag would publish a
            // stale or default number.
            if (!internalClass.IsNull("Altitude"))
            {
                xmlClass.altitude = internalClass.Altitude;
                xmlClass.altitudeSpecified = true;
            }
            if (!internalClass.IsNull("EllipsiodalHeight"))
            {
                xmlClass.ellipsiodnalHeight = internalClass.EllipsiodalHeight;
                xmlClass.ellipsiodnalHeightSpecified = true;
            }
            if (!internalClass.IsNull("Latitude"))
            {
                xmlClass.latitude = internalClass.Latitude;
                xmlClass.latitudeSpecified = true;
            }
            if (!internalClass.IsNull("Longitude"))
            {
                xmlClass.longitude = internalClass.Longitude;
                xmlClass.longitudeSpecified = true;
            }
            if (!internalClass.IsNull("Manufacturer"))
                xmlClass.manufacturer = internalClass.Manufacturer;
            if (!internalClass.IsNull("Model"))
                xmlClass.model = internalClass.Model;
            // The internal OriginalId goes back to the XML id. This preserves the identifier read
            // on import when a file is written out again.
            if (!internalClass.IsNull("OriginalId"))
                xmlClass.id = internalClass.OriginalId;
            // Orthometric height follows the same paired pattern as altitude. Each numeric member
            // has its own flag, so one height can be written while the other stays absent.
            if (!internalClass.IsNull("OrthometricHeight"))
            {
                xmlClass.orthometricHeight = internalClass.OrthometricHeight;
                xmlClass.orthometricHeightSpecified = true;
            }
            if (!internalClass.IsNull("SerialNumber"))
                xmlClass.serialNumber = internalClass.SerialNumber;
        }

        /// <summary>
        /// Import for LandXML11 antenna details. It is identical to the LandXML10 version,
        /// including the ellipsiodnalHeight member spelling on the XML side.
        /// </summary>
        public static void UpdateFromTo(LandXML11.GPSAntennaDetails xmlClass, SurveyGPSAntennaDetailsIo internalClass)
        {
            if (xmlClass.altitudeSpecified)
                internalClass.Altitude = xmlClass.altitude;
            if (xmlClass.ellipsiodnalHeightSpecified)
                internalClass.EllipsiodalHeight = xmlClass.ellipsiodnalHeight;
            if (xmlClass.latitudeSpecified)
                internalClass.Latitude = xmlClass.latitude;
            if (xmlClass.longitudeSpecified)
                internalClass.Longitude = xmlClass.longitude;
            if (!Equals(xmlClass.manufacturer, null))
                internalClass.Manufacturer = xmlClass.manufacturer;
            if (!Equals(xmlClass.model, null))
                internalClass.Model = xmlClass.model;
            if (!Equals(xmlClass.id, null))
                internalClass.OriginalId = xmlClass.id;
            if (xmlClass.orthometricHeightSpecified)
                internalClass.OrthometricHeight = xmlClass.orthometricHeight;
            if (!Equals(xmlClass.serialNumber, null))
                internalClass.SerialNumber = xmlClass.serialNumber;
        }

        /// <summary>
        /// Export for LandXML11 antenna details, with the same paired value and flag writes as the
        /// LandXML10 export.
        /// </summary>
        public static void UpdateFromTo(SurveyGPSAntennaDetailsIo internalClass, LandXML11.GPSAntennaDetails xmlClass)
        {
            if (!internalClass.IsNull("Altitude"))
            {
                xmlClass.altitude = internalClass.Altitude;
                xmlClass.altitudeSpecified = true;
            }
            if (!internalClass.IsNull("EllipsiodalHeight"))
            {
                xmlClass.ellipsiodnalHeight = internalClass.EllipsiodalHeight;
                xmlClass.ellipsiodnalHeightSpecified = true;
            }
            if (!internalClass.IsNull("Latitude"))
            {
                xmlClass.latitude = internalClass.Latitude;
                xmlClass.latitudeSpecified = true;
            }
            if (!internalClass.IsNull("Longitude"))
            {
                xmlClass.longitude = internalClass.Longitude;
                xmlClass.longitudeSpecified = true;
            }
            if (!internalClass.IsNull("Manufacturer"))
                xmlClass.manufacturer = internalClass.Manufacturer;
            if (!internalClass.IsNull("Model"))
                xmlClass.model = internalClass.Model;
            if (!internalClass.IsNull("OriginalId"))
                xmlClass.id = internalClass.OriginalId;
            if (!internalClass.IsNull("OrthometricHeight"))
            {
                xmlClass.orthometricHeight = internalClass.OrthometricHeight;
                xmlClass.orthometricHeightSpecified = true;
            }
            if (!internalClass.IsNull("SerialNumber"))
                xmlClass.serialNumber = internalClass.SerialNumber;
        }

        /// <summary>
        /// Import for LandXML12 antenna details. In this schema class, the ellipsoidal height
        /// member and its flag are spelled ellipsiodalHeight and ellipsiodalHeightSpecified, not
        /// ellipsiodnalHeight.
        /// </summary>
        public static void UpdateFromTo(LandXML12.GPSAntennaDetails xmlClass, SurveyGPSAntennaDetailsIo internalClass)
        {
            if (xmlClass.altitudeSpecified)
                internalClass.Altitude = xmlClass.altitude;
            // The flag name changes with the spelling. Copying a line from the LandXML10 or
            // LandXML11 overloads into this one would not compile until the member name is
            // adjusted.
            if (xmlClass.ellipsiodalHeightSpecified)
                internalClass.EllipsiodalHeight = xmlClass.ellipsiodalHeight;
            if (xmlClass.latitudeSpecified)
                internalClass.Latitude = xmlClass.latitude;
            if (xmlClass.longitudeSpecified)
                internalClass.Longitude = xmlClass.longitude;
            if (!Equals(xmlClass.manufacturer, null))
                internalClass.Manufacturer = xmlClass.manufacturer;
            if (!Equals(xmlClass.model, null))
                internalClass.Model = xmlClass.model;
            if (!Equals(xmlClass.id, null))
                internalClass.OriginalId = xmlClass.id;
            if (xmlClass.orthometricHeightSpecified)
                internalClass.OrthometricHeight = xmlClass.orthometricHeight;
            if (!Equals(xmlClass.serialNumber, null))
                internalClass.SerialNumber = xmlClass.serialNumber;
        }

        /// <summary>
        /// Export for LandXML12 antenna details. It uses the same guards as the other exports but
        /// the LandXML12 member spelling for ellipsoidal height.
        /// </summary>
        public static void UpdateFromTo(SurveyGPSAntennaDetailsIo internalClass, LandXML12.GPSAntennaDetails xmlClass)
        {
            if (!internalClass.IsNull("Altitude"))
            {
                xmlClass.altitude = internalClass.Altitude;
                xmlClass.altitudeSpecified = true;
            }
            if (!internalClass.IsNull("EllipsiodalHeight"))
            {
                // This writes ellipsiodalHeight and its matching flag. The internal property name
                // EllipsiodalHeight is the same in all three schema versions.
                xmlClass.ellipsiodalHeight = internalClass.EllipsiodalHeight;
                xmlClass.ellipsiodalHeightSpecified = true;
            }
            if (!internalClass.IsNull("Latitude"))
            {
                xmlClass.latitude = internalClass.Latitude;
                xmlClass.latitudeSpecified = true;
            }
            if (!internalClass.IsNull("Longitude"))
            {
                xmlClass.longitude = internalClass.Longitude;
                xmlClass.longitudeSpecified = true;
            }
            if (!internalClass.IsNull("Manufacturer"))
                xmlClass.manufacturer = internalClass.Manufacturer;
            if (!internalClass.IsNull("Model"))
                xmlClass.model = internalClass.Model;
            if (!internalClass.IsNull("OriginalId"))
                xmlClass.id = internalClass.OriginalId;
            if (!internalClass.IsNull("OrthometricHeight"))
            {
                xmlClass.orthometricHeight = internalClass.OrthometricHeight;
                xmlClass.orthometricHeightSpecified = true;
            }
            if (!internalClass.IsNull("SerialNumber"))
                xmlClass.serialNumber = internalClass.SerialNumber;
        }

        /// <summary>
        /// Imports LandXML10 GPS receiver details. All four mapped members are reference values, so
        /// each is guarded by a null check only, and no Specified flags are involved.
        /// </summary>
        public static void UpdateFromTo(LandXML10.GPSReceiverDetails xmlClass, SurveyGPSReceiverDetailsIo internalClass)
        {
            if (!Equals(xmlClass.manufacturer, null))
                internalClass.Manufacturer = xmlClass.manufacturer;
            if (!Equals(xmlClass.model, null))
                internalClass.Model = xmlClass.model;
            if (!Equals(xmlClass.id, null))
                internalClass.OriginalId = xmlClass.id;
            if (!Equals(xmlClass.serialNumber, null))
                internalClass.SerialNumber = xmlClass.serialNumber;
        }

        /// <summary>
        /// Exports receiver details to LandXML10. Each member is written only when IsNull reports
        /// it as set, and OriginalId becomes the XML id.
        /// </summary>
        public static void UpdateFromTo(SurveyGPSReceiverDetailsIo internalClass, LandXML10.GPSReceiverDetails xmlClass)
        {
            if (!internalClass.IsNull("Manufacturer"))
                xmlClass.manufacturer = internalClass.Manufacturer;
            if (!internalClass.IsNull("Model"))
                xmlClass.model = internalClass.Model;
            if (!internalClass.IsNull("OriginalId"))
                xmlClass.id = internalClass.OriginalId;
            if (!internalClass.IsNull("SerialNumber"))
                xmlClass.serialNumber = internalClass.SerialNumber;
        }

        /// <summary>
        /// Receiver import for LandXML11, with the same four members and null checks as the
        /// LandXML10 version.
        /// </summary>
        public static void UpdateFromTo(LandXML11.GPSReceiverDetails xmlClass, SurveyGPSReceiverDetailsIo internalClass)
        {
            if (!Equals(xmlClass.manufacturer, null))
                internalClass.Manufacturer = xmlClass.manufacturer;
            if (!Equals(xmlClass.model, null))
                internalClass.Model = xmlClass.model;
            if (!Equals(xmlClass.id, null))
                internalClass.OriginalId = xmlClass.id;
            if (!Equals(xmlClass.serialNumber, null))
                internalClass.SerialNumber = xmlClass.serialNumber;
        }

        /// <summary>
        /// Receiver export for LandXML11, with the same four guarded writes as the LandXML10
        /// version.
        /// </summary>
        public static void UpdateFromTo(SurveyGPSReceiverDetailsIo internalClass, LandXML11.GPSReceiverDetails xmlClass)
        {
            if (!internalClass.IsNull("Manufacturer"))
                xmlClass.manufacturer = internalClass.Manufacturer;
            if (!internalClass.IsNull("Model"))
                xmlClass.model = internalClass.Model;
            if (!internalClass.IsNull("OriginalId"))
                xmlClass.id = internalClass.OriginalId;
            if (!internalClass.IsNull("SerialNumber"))
                xmlClass.serialNumber = internalClass.SerialNumber;
        }

        /// <summary>
        /// Receiver import for LandXML12, with the same four members and null checks as the other
        /// receiver imports.
        /// </summary>
        public static void UpdateFromTo(LandXML12.GPSReceiverDetails xmlClass, SurveyGPSReceiverDetailsIo internalClass)
        {
            if (!Equals(xmlClass.manufacturer, null))
                internalClass.Manufacturer = xmlClass.manufacturer;
            if (!Equals(xmlClass.model, null))
                internalClass.Model = xmlClass.model;
            if (!Equals(xmlClass.id, null))
                internalClass.OriginalId = xmlClass.id;
            if (!Equals(xmlClass.serialNumber, null))
                internalClass.SerialNumber = xmlClass.serialNumber;
        }

        /// <summary>
        /// Receiver export for LandXML12, unchanged in shape from the LandXML10 and LandXML11
        /// exports.
        /// </summary>
        public static void UpdateFromTo(SurveyGPSReceiverDetailsIo internalClass, LandXML12.GPSReceiverDetails xmlClass)
        {
            if (!internalClass.IsNull("Manufacturer"))
                xmlClass.manufacturer = internalClass.Manufacturer;
            if (!internalClass.IsNull("Model"))
                xmlClass.model = internalClass.Model;
            if (!internalClass.IsNull("OriginalId"))
                xmlClass.id = internalClass.OriginalId;
            if (!internalClass.IsNull("SerialNumber"))
                xmlClass.serialNumber = internalClass.SerialNumber;
        }

        /// <summary>
        /// Imports LandXML10 instrument details. This is the largest mapping in the class: eight
        /// numeric members each gated by their Specified flag, plus four string members gated by a
        /// null check. Members appear in a fixed order that the export and the LandXML11 overloads
        /// repeat. Keeping that order makes the four instrument overloads easy to compare line by
        /// line.
        /// </summary>
        public static void UpdateFromTo(LandXML10.InstrumentDetails xmlClass, SurveyInstrumentDetailsIo internalClass)
        {
            // Each numeric member is copied only when its flag is true. A missing carrier
            // wavelength therefore leaves the internal value as it was instead of replacing it
            // with 0.
            if (xmlClass.carrierWavelengthSpecified)
                internalClass.CarrierWavelength = xmlClass.carrierWavelength;
            if (xmlClass.edmAccuracyConstantSpecified)
                internalClass.EdmAccuracyConstant = xmlClass.edmAccuracyConstant;
            // The XML member edmAccuracyppm maps to the internal EdmAccuracyPPM. Several
            // instrument members use shortened or differently cased names on the XML side, such as
            // horiz, vert and ppm.
            if (xmlClass.edmAccuracyppmSpecified)
                internalClass.EdmAccuracyPPM = xmlClass.edmAccuracyppm;
            if (xmlClass.edmVertOffsetSpecified)
                internalClass.EdmVerticalOffset = xmlClass.edmVertOffset;
            if (xmlClass.horizAnglePrecisionSpecified)
                internalClass.HorizontalAnglePrecision = xmlClass.horizAnglePrecision;
            if (xmlClass.horizCollimationSpecified)
                internalClass.HorizontalCollimation = xmlClass.horizCollimation;
            if (!Equals(xmlClass.manufacturer, null))
                internalClass.Manufacturer = xmlClass.manufacturer;
            if (!Equals(xmlClass.model, null))
                internalClass.Model = xmlClass.model;
            // The refractive index is gated like the other numeric members. A stored 0 reaches the
            // internal object only when the file marks the attribute as present.
            if (xmlClass.refractiveIndexSpecified)
                internalClass.RefractiveIndex = xmlClass.refractiveIndex;
            if (xmlClass.zenithAnglePrecisionSpecified)
                internalClass.ZenithAnglePrecision = xmlClass.zenithAnglePrecision;
            if (xmlClass.vertCollimationSpecified)
                internalClass.VerticalCollimation = xmlClass.vertCollimation;
            // As with the GPS overloads, the XML id is kept as OriginalId for a later export.
            if (!Equals(xmlClass.id, null))
                internalClass.OriginalId = xmlClass.id;
            if (!Equals(xmlClass.serialNumber, null))
                internalClass.SerialNumber = xmlClass.serialNumber;
        }

        /// <summary>
        /// Exports internal instrument details to LandXML10. Each numeric member is written
        /// together with its Specified flag, and each string member is written alone, in the same
        /// order as the import.
        /// </summary>
        public static void UpdateFromTo(SurveyInstrumentDetailsIo internalClass, LandXML10.InstrumentDetails xmlClass)
        {
            // Setting the flag alongside the value is what marks the numeric attribute as present
            // on the XML side. Members whose internal value is null keep their existing XML value
            // and flag.
            if (!internalClass.IsNull("CarrierWavelength"))
            {
                xmlClass.carrierWavelength = internalClass.CarrierWavelength;
                xmlClass.carrierWavelengthSpecified = true;
            }
            if (!internalClass.IsNull("EdmAccuracyConstant"))
            {
                xmlClass.edmAccuracyConstant = internalClass.EdmAccuracyConstant;
                xmlClass.edmAccuracyConstantSpecified = true;
            }
            if (!internalClass.IsNull("EdmAccuracyPPM"))
            {
                xmlClass.edmAccuracyppm = internalClass.EdmAccuracyPPM;
                xmlClass.edmAccuracyppmSpecified = true;
            }
            if (!internalClass.IsNull("EdmVerticalOffset"))
            {
                xmlClass.edmVertOffset = internalClass.EdmVerticalOffset;
                xmlClass.edmVertOffsetSpecified = true;
            }
            // Precision and collimation values are copied as they are. No unit conversion takes
            // place in either direction, so both sides must already use the same units.
            if (!internalClass.IsNull("HorizontalAnglePrecision"))
            {
                xmlClass.horizAnglePrecision = internalClass.HorizontalAnglePrecision;
                xmlClass.horizAnglePrecisionSpecified = true;
            }
            if (!internalClass.IsNull("HorizontalCollimation"))
            {
                xmlClass.horizCollimation = internalClass.HorizontalCollimation;
                xmlClass.horizCollimationSpecified = true;
            }
            if (!internalClass.IsNull("Manufacturer"))
                xmlClass.manufacturer = internalClass.Manufacturer;
            if (!internalClass.IsNull("Model"))
                xmlClass.model = internalClass.Model;
            if (!internalClass.IsNull("RefractiveIndex"))
            {
                xmlClass.refractiveIndex = internalClass.RefractiveIndex;
                xmlClass.refractiveIndexSpecified = true;
            }
            if (!internalClass.IsNull("ZenithAnglePrecision"))
            {
                xmlClass.zenithAnglePrecision = internalClass.ZenithAnglePrecision;
                xmlClass.zenithAnglePrecisionSpecified = true;
            }
            if (!internalClass.IsNull("VerticalCollimation"))
            {
                xmlClass.vertCollimation = internalClass.VerticalCollimation;
                xmlClass.vertCollimationSpecified = true;
            }
            // OriginalId returns to the XML id. A value read on import therefore comes back out
            // unchanged on export.
            if (!internalClass.IsNull("OriginalId"))
                xmlClass.id = internalClass.OriginalId;
            if (!internalClass.IsNull("SerialNumber"))
                xmlClass.serialNumber = internalClass.SerialNumber;
        }

        /// <summary>
        /// Instrument import for LandXML11. It has the same members, flags and order as the
        /// LandXML10 import, so edits to one should normally be matched in the other.
        /// </summary>
        public static void UpdateFromTo(LandXML11.InstrumentDetails xmlClass, SurveyInstrumentDetailsIo internalClass)
        {
            if (xmlClass.carrierWavelengthSpecified)
                internalClass.CarrierWavelength = xmlClass.carrierWavelength;
            if (xmlClass.edmAccuracyConstantSpecified)
                internalClass.EdmAccuracyConstant = xmlClass.edmAccuracyConstant;
            if (xmlClass.edmAccuracyppmSpecified)
                internalClass.EdmAccuracyPPM = xmlClass.edmAccuracyppm;
            if (xmlClass.edmVertOffsetSpecified)
                internalClass.EdmVerticalOffset = xmlClass.edmVertOffset;
            if (xmlClass.horizAnglePrecisionSpecified)
                internalClass.HorizontalAnglePrecision = xmlClass.horizAnglePrecision;
            if (xmlClass.horizCollimationSpecified)
                internalClass.HorizontalCollimation = xmlClass.horizCollimation;
            if (!Equals(xmlClass.manufacturer, null))
                internalClass.Manufacturer = xmlClass.manufacturer;
            if (!Equals(xmlClass.model, null))
                internalClass.Model = xmlClass.model;
            if (xmlClass.refractiveIndexSpecified)
                internalClass.RefractiveIndex = xmlClass.refractiveIndex;
            if (xmlClass.zenithAnglePrecisionSpecified)
                internalClass.ZenithAnglePrecision = xmlClass.zenithAnglePrecision;
            if (xmlClass.vertCollimationSpecified)
                internalClass.VerticalCollimation = xmlClass.vertCollimation;
            if (!Equals(xmlClass.id, null))
                internalClass.OriginalId = xmlClass.id;
            if (!Equals(xmlClass.serialNumber, null))
                internalClass.SerialNumber = xmlClass.serialNumber;
        }

        /// <summary>
        /// Instrument export for LandXML11, matching the LandXML10 export member for member.
        /// </summary>
        public static void UpdateFromTo(SurveyInstrumentDetailsIo internalClass, LandXML11.InstrumentDetails xmlClass)
        {
            if (!internalClass.IsNull("CarrierWavelength"))
            {
                xmlClass.carrierWavelength = internalClass.CarrierWavelength;
                xmlClass.carrierWavelengthSpecified = true;
            }
            if (!internalClass.IsNull("EdmAccuracyConstant"))
            {
                xmlClass.edmAccuracyConstant = internalClass.EdmAccuracyConstant;
                xmlClass.edmAccuracyConstantSpecified = true;
            }
            if (!internalClass.IsNull("EdmAccuracyPPM"))
            {
                xmlClass.edmAccuracyppm = internalClass.EdmAccuracyPPM;
                xmlClass.edmAccuracyppmSpecified = true;
            }
            if (!internalClass.IsNull("EdmVerticalOffset"))
            {
                xmlClass.edmVertOffset = internalClass.EdmVerticalOffset;
                xmlClass.edmVertOffsetSpecified = true;
            }
            if (!internalClass.IsNull("HorizontalAnglePrecision"))
            {
                xmlClass.horizAnglePrecision = internalClass.HorizontalAnglePrecision;
                xmlClass.horizAnglePrecisionSpecified = true;
            }
            if (!internalClass.IsNull("HorizontalCollimation"))
            {
                xmlClass.horizCollimation = internalClass.HorizontalCollimation;
                xmlClass.horizCollimationSpecified = true;
            }
            if (!internalClass.IsNull("Manufacturer"))
                xmlClass.manufacturer = internalClass.Manufacturer;
            if (!internalClass.IsNull("Model"))
                xmlClass.model = internalClass.Model;
            if (!internalClass.IsNull("RefractiveIndex"))
            {
                xmlClass.refractiveIndex = internalClass.RefractiveIndex;
                xmlClass.refractiveIndexSpecified = true;
            }
            if (!internalClass.IsNull("ZenithAnglePrecision"))
            {
                xmlClass.zenithAnglePrecision = internalClass.ZenithAnglePrecision;
                xmlClass.zenithAnglePrecisionSpecified = true;
            }
            if (!internalClass.IsNull("VerticalCollimation"))
            {
                xmlClass.vertCollimation = internalClass.VerticalCollimation;
                xmlClass.vertCollimationSpecified = true;
            }
            // As in every export here, OriginalId and SerialNumber are written only when the
            // internal object reports them as non-null. Otherwise the XML members keep their
            // previous values.
            if (!internalClass.IsNull("OriginalId"))
                xmlClass.id = internalClass.OriginalId;
            if (!internalClass.IsNull("SerialNumber"))
                xmlClass.serialNumber = internalClass.SerialNumber;
        }
    }
}
