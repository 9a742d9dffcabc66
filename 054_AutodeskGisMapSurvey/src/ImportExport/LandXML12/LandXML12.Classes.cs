// LandXML 1.2 classes for XmlSerializer: only the elements and attributes the survey import/export
// and its extension read and write (LandXML is a public schema).
#pragma warning disable 1591
namespace Autodesk.Gis.Map.Survey.ImportExport.LandXML12
{
    using System.Xml.Serialization;

    /// <summary>
    /// Every type in this model carries the same namespace. XmlSerializer matches elements by name
    /// and namespace together, so a Project root in any other namespace is rejected, and such a
    /// child element is skipped on read.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class Project
    {
        /// <summary>
        /// A null string attribute is left out on write, and an absent attribute reads back as
        /// null, so null and "not in the file" are indistinguishable here.
        /// </summary>
        [XmlAttribute("name")] public string name { get; set; }
        [XmlAttribute("desc")] public string desc { get; set; }
        /// <summary>
        /// Written only when stateSpecified is true. On read, XmlSerializer sets stateSpecified to
        /// true whenever the attribute is present. Without the flag, an unset state would be
        /// emitted as abandoned, the enum's zero member.
        /// </summary>
        [XmlAttribute("state")] public stateType state { get; set; }
        [XmlIgnore] public bool stateSpecified { get; set; }
        /// <summary>
        /// Each FieldNote child becomes one FieldNote object in this array, in document order.
        /// Putting an object of any other type into the array makes serialization throw, because no
        /// element name is mapped to that type.
        /// </summary>
        [XmlElement("FieldNote", typeof(FieldNote))]
        public object[] Items { get; set; }
    }

    /// <summary>
    /// Application has attributes only; no child elements are mapped, so any children in the input
    /// are ignored on read.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class Application
    {
        [XmlAttribute("name")] public string name { get; set; }
        [XmlAttribute("desc")] public string desc { get; set; }
        [XmlAttribute("manufacturer")] public string manufacturer { get; set; }
        [XmlAttribute("version")] public string version { get; set; }
        [XmlAttribute("manufacturerURL")] public string manufacturerURL { get; set; }
        /// <summary>
        /// timeStamp is kept as raw text, so the serializer neither parses nor reformats it and the
        /// caller must supply the exact string. Even a non-null value is written only when
        /// timeStampSpecified is true.
        /// </summary>
        [XmlAttribute("timeStamp")] public string timeStamp { get; set; }
        [XmlIgnore] public bool timeStampSpecified { get; set; }
    }

    /// <summary>
    /// CoordinateSystem is all pass-through string attributes, each omitted when null, plus one
    /// numeric attribute, rotationAngle, which uses the Specified pattern.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class CoordinateSystem
    {
        [XmlAttribute("desc")] public string desc { get; set; }
        [XmlAttribute("name")] public string name { get; set; }
        [XmlAttribute("epsgCode")] public string epsgCode { get; set; }
        [XmlAttribute("ogcWktCode")] public string ogcWktCode { get; set; }
        [XmlAttribute("horizontalDatum")] public string horizontalDatum { get; set; }
        [XmlAttribute("verticalDatum")] public string verticalDatum { get; set; }
        [XmlAttribute("ellipsoidName")] public string ellipsoidName { get; set; }
        [XmlAttribute("horizontalCoordinateSystemName")] public string horizontalCoordinateSystemName { get; set; }
        [XmlAttribute("geocentricCoordinateSystemName")] public string geocentricCoordinateSystemName { get; set; }
        [XmlAttribute("fileLocation")] public string fileLocation { get; set; }
        [XmlAttribute("datum")] public string datum { get; set; }
        [XmlAttribute("fittedCoordinateSystemName")] public string fittedCoordinateSystemName { get; set; }
        [XmlAttribute("compoundCoordinateSystemName")] public string compoundCoordinateSystemName { get; set; }
        [XmlAttribute("localCoordinateSystemName")] public string localCoordinateSystemName { get; set; }
        [XmlAttribute("geographicCoordinateSystemName")] public string geographicCoordinateSystemName { get; set; }
        [XmlAttribute("projectedCoordinateSystemName")] public string projectedCoordinateSystemName { get; set; }
        [XmlAttribute("verticalCoordinateSystemName")] public string verticalCoordinateSystemName { get; set; }
        /// <summary>
        /// An element without rotationAngle reads as 0 with rotationAngleSpecified false. The flag
        /// is the only way to tell an absent angle from a real angle of 0, so set both when
        /// writing.
        /// </summary>
        [XmlAttribute("rotationAngle")] public double rotationAngle { get; set; }
        [XmlIgnore] public bool rotationAngleSpecified { get; set; }
    }

    /// <summary>
    /// Units holds a single unit-system child chosen by element name. Metric maps to a Metric
    /// object and Imperial to an Imperial object. On write, the object's runtime type picks the
    /// element name, and any other type makes serialization throw.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class Units
    {
        [XmlElement("Imperial", typeof(Imperial))]
        [XmlElement("Metric", typeof(Metric))]
        public object Item { get; set; }
    }

    /// <summary>
    /// Attributes here without a Specified companion are always written, even if never set. A new
    /// Metric() emits areaUnit="hectare", linearUnit="millimeter", volumeUnit="cubicMeter",
    /// temperatureUnit="celsius", pressureUnit="HPA", angularUnit and directionUnit="radians", and
    /// elevationUnit="meter": the zero member of each enum.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class Metric
    {
        [XmlAttribute("areaUnit")] public metArea areaUnit { get; set; }
        [XmlAttribute("linearUnit")] public metLinear linearUnit { get; set; }
        [XmlAttribute("volumeUnit")] public metVolume volumeUnit { get; set; }
        [XmlAttribute("temperatureUnit")] public metTemperature temperatureUnit { get; set; }
        [XmlAttribute("pressureUnit")] public metPressure pressureUnit { get; set; }
        /// <summary>
        /// The optional units from here on follow the Specified pattern. Assigning diameterUnit =
        /// meter while diameterUnitSpecified stays false writes nothing.
        /// </summary>
        [XmlAttribute("diameterUnit")] public metDiameter diameterUnit { get; set; }
        [XmlIgnore] public bool diameterUnitSpecified { get; set; }
        [XmlAttribute("widthUnit")] public metWidth widthUnit { get; set; }
        [XmlIgnore] public bool widthUnitSpecified { get; set; }
        [XmlAttribute("heightUnit")] public metHeight heightUnit { get; set; }
        [XmlIgnore] public bool heightUnitSpecified { get; set; }
        [XmlAttribute("velocityUnit")] public metVelocity velocityUnit { get; set; }
        [XmlIgnore] public bool velocityUnitSpecified { get; set; }
        [XmlAttribute("flowUnit")] public metFlow flowUnit { get; set; }
        [XmlIgnore] public bool flowUnitSpecified { get; set; }
        [XmlAttribute("angularUnit")] public angularType angularUnit { get; set; }
        [XmlAttribute("directionUnit")] public angularType directionUnit { get; set; }
        /// <summary>
        /// The initializer runs in the constructor, which XmlSerializer also calls on read. A new
        /// object and an element read without latLongAngularUnit therefore both hold
        /// decimaldegrees, written as "decimal degrees", rather than the zero member radians.
        /// </summary>
        [XmlAttribute("latLongAngularUnit")] public latLongAngularType latLongAngularUnit { get; set; } = latLongAngularType.decimaldegrees;
        [XmlAttribute("elevationUnit")] public elevationType elevationUnit { get; set; }
    }

    /// <summary>
    /// Imperial mirrors Metric with imperial enums. An unset instance writes areaUnit="acre",
    /// linearUnit="foot", volumeUnit="cubicFeet", temperatureUnit="fahrenheit" and
    /// pressureUnit="inHG". The angular, direction and elevation units use the same enums as
    /// Metric, with the same defaults.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class Imperial
    {
        [XmlAttribute("areaUnit")] public impArea areaUnit { get; set; }
        [XmlAttribute("linearUnit")] public impLinear linearUnit { get; set; }
        [XmlAttribute("volumeUnit")] public impVolume volumeUnit { get; set; }
        [XmlAttribute("temperatureUnit")] public impTemperature temperatureUnit { get; set; }
        [XmlAttribute("pressureUnit")] public impPressure pressureUnit { get; set; }
        [XmlAttribute("diameterUnit")] public impDiameter diameterUnit { get; set; }
        [XmlIgnore] public bool diameterUnitSpecified { get; set; }
        [XmlAttribute("widthUnit")] public impWidth widthUnit { get; set; }
        [XmlIgnore] public bool widthUnitSpecified { get; set; }
        [XmlAttribute("heightUnit")] public impHeight heightUnit { get; set; }
        [XmlIgnore] public bool heightUnitSpecified { get; set; }
        [XmlAttribute("velocityUnit")] public impVelocity velocityUnit { get; set; }
        [XmlIgnore] public bool velocityUnitSpecified { get; set; }
        [XmlAttribute("flowUnit")] public impFlow flowUnit { get; set; }
        [XmlIgnore] public bool flowUnitSpecified { get; set; }
        [XmlAttribute("angularUnit")] public angularType angularUnit { get; set; }
        [XmlAttribute("directionUnit")] public angularType directionUnit { get; set; }
        /// <summary>
        /// Same initializer as in Metric, so an absent latLongAngularUnit reads as decimaldegrees
        /// here too.
        /// </summary>
        [XmlAttribute("latLongAngularUnit")] public latLongAngularType latLongAngularUnit { get; set; } = latLongAngularType.decimaldegrees;
        [XmlAttribute("elevationUnit")] public elevationType elevationUnit { get; set; }
    }

    /// <summary>
    /// HeadOfPower has two string attributes, each omitted on write when null.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class HeadOfPower
    {
        [XmlAttribute("name")] public string name { get; set; }
        [XmlAttribute("jurisdiction")] public string jurisdiction { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class SurveyHeader
    {
        /// <summary>
        /// Children of four kinds may appear mixed and repeated in this one array, kept in document
        /// order. Code reading it must test each item's type, for example item is Units, rather
        /// than rely on position. An object of an unmapped type makes serialization throw.
        /// </summary>
        [XmlElement("Units", typeof(Units))]
        [XmlElement("CoordinateSystem", typeof(CoordinateSystem))]
        [XmlElement("FieldNote", typeof(FieldNote))]
        [XmlElement("HeadOfPower", typeof(HeadOfPower))]
        public object[] Items { get; set; }
        [XmlAttribute("name")] public string name { get; set; }
        [XmlAttribute("desc")] public string desc { get; set; }
        [XmlAttribute("purpose")] public purposeType purpose { get; set; }
        [XmlIgnore] public bool purposeSpecified { get; set; }
        /// <summary>
        /// Start and end times are stored as raw text. Each is written only when its Specified flag
        /// is true, even if the string is set.
        /// </summary>
        [XmlAttribute("startTime")] public string startTime { get; set; }
        [XmlIgnore] public bool startTimeSpecified { get; set; }
        [XmlAttribute("endTime")] public string endTime { get; set; }
        [XmlIgnore] public bool endTimeSpecified { get; set; }
        [XmlAttribute("surveyor")] public string surveyor { get; set; }
        [XmlAttribute("surveyorFirm")] public string surveyorFirm { get; set; }
        [XmlAttribute("surveyorReference")] public string surveyorReference { get; set; }
        [XmlAttribute("surveyorRegistration")] public string surveyorRegistration { get; set; }
        [XmlAttribute("type")] public surveyType type { get; set; }
        [XmlIgnore] public bool typeSpecified { get; set; }
        /// <summary>
        /// The @ prefix lets the C# keyword serve as a property name; the XML attribute is still
        /// named class.
        /// </summary>
        [XmlAttribute("class")] public string @class { get; set; }
        [XmlAttribute("county")] public string county { get; set; }
        [XmlAttribute("jurisdiction")] public string jurisdiction { get; set; }
        [XmlAttribute("documentStatus")] public string documentStatus { get; set; }
        [XmlAttribute("surveyStatus")] public string surveyStatus { get; set; }
        [XmlAttribute("submissionDate")] public string submissionDate { get; set; }
        [XmlIgnore] public bool submissionDateSpecified { get; set; }
        /// <summary>
        /// For bools the flag separates absent from false. With no attribute, the value reads false
        /// with applyAtmosphericCorrectionSpecified false; with "false" present, it reads false
        /// with the flag true.
        /// </summary>
        [XmlAttribute("applyAtmosphericCorrection")] public bool applyAtmosphericCorrection { get; set; }
        [XmlIgnore] public bool applyAtmosphericCorrectionSpecified { get; set; }
        /// <summary>
        /// Doubles are written and parsed in culture-invariant form, so 1013.25 is written as
        /// "1013.25" whatever the machine's locale. Input text that cannot be parsed as a number
        /// makes deserialization throw.
        /// </summary>
        [XmlAttribute("pressure")] public double pressure { get; set; }
        [XmlIgnore] public bool pressureSpecified { get; set; }
        [XmlAttribute("temperature")] public double temperature { get; set; }
        [XmlIgnore] public bool temperatureSpecified { get; set; }
        [XmlAttribute("applySeaLevelCorrection")] public bool applySeaLevelCorrection { get; set; }
        [XmlIgnore] public bool applySeaLevelCorrectionSpecified { get; set; }
        /// <summary>
        /// After a read, a false Specified flag on these factors means the file did not give them,
        /// not that the factor is 0.
        /// </summary>
        [XmlAttribute("scaleFactor")] public double scaleFactor { get; set; }
        [XmlIgnore] public bool scaleFactorSpecified { get; set; }
        [XmlAttribute("seaLevelCorrectionFactor")] public double seaLevelCorrectionFactor { get; set; }
        [XmlIgnore] public bool seaLevelCorrectionFactorSpecified { get; set; }
        [XmlAttribute("combinedFactor")] public double combinedFactor { get; set; }
        [XmlIgnore] public bool combinedFactorSpecified { get; set; }
        /// <summary>
        /// Accuracy values are plain strings, passed through without any numeric check.
        /// </summary>
        [XmlAttribute("horizontalAccuracy")] public string horizontalAccuracy { get; set; }
        [XmlAttribute("verticalAccuracy")] public string verticalAccuracy { get; set; }
        [XmlAttribute("communityTitleSchemeName")] public string communityTitleSchemeName { get; set; }
        /// <summary>
        /// An int attribute with non-numeric text makes deserialization throw;
        /// communityTitleSchemeNoSpecified distinguishes absent from 0.
        /// </summary>
        [XmlAttribute("communityTitleSchemeNo")] public int communityTitleSchemeNo { get; set; }
        [XmlIgnore] public bool communityTitleSchemeNoSpecified { get; set; }
        [XmlAttribute("surveyPurpose")] public string surveyPurpose { get; set; }
        [XmlAttribute("surveyFormat")] public string surveyFormat { get; set; }
        /// <summary>
        /// Here state is a plain string, unlike the stateType enum on Project, Survey, CgPoints and
        /// PointType. Any text is accepted and written back unchanged, with no enum check.
        /// </summary>
        [XmlAttribute("state")] public string state { get; set; }
    }

    /// <summary>
    /// Survey pairs one SurveyHeader child with a mixed list of equipment, point groups and notes.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class Survey
    {
        /// <summary>
        /// A single SurveyHeader element; when this property is null, nothing is written for it.
        /// </summary>
        [XmlElement("SurveyHeader")] public SurveyHeader SurveyHeader { get; set; }
        /// <summary>
        /// Equipment, CgPoints and FieldNote children share this array in document order. Readers
        /// must test each item's runtime type to find point groups among equipment and notes.
        /// </summary>
        [XmlElement("Equipment", typeof(Equipment))]
        [XmlElement("CgPoints", typeof(CgPoints))]
        [XmlElement("FieldNote", typeof(FieldNote))]
        public object[] Items { get; set; }
        /// <summary>
        /// date is raw text and is written only when dateSpecified is true.
        /// </summary>
        [XmlAttribute("date")] public string date { get; set; }
        [XmlIgnore] public bool dateSpecified { get; set; }
        [XmlAttribute("name")] public string name { get; set; }
        [XmlAttribute("desc")] public string desc { get; set; }
        [XmlAttribute("startTime")] public string startTime { get; set; }
        [XmlIgnore] public bool startTimeSpecified { get; set; }
        [XmlAttribute("endTime")] public string endTime { get; set; }
        [XmlIgnore] public bool endTimeSpecified { get; set; }
        [XmlAttribute("horizontalAccuracy")] public string horizontalAccuracy { get; set; }
        [XmlAttribute("verticalAccuracy")] public string verticalAccuracy { get; set; }
        /// <summary>
        /// Like Project's state, this enum is written only with stateSpecified true; unset, it
        /// would otherwise be emitted as abandoned.
        /// </summary>
        [XmlAttribute("state")] public stateType state { get; set; }
        [XmlIgnore] public bool stateSpecified { get; set; }
    }

    /// <summary>
    /// Equipment wraps exactly one detail element, and its element name decides which of the three
    /// types Item holds after a read.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class Equipment
    {
        [XmlElement("InstrumentDetails", typeof(InstrumentDetails))]
        [XmlElement("GPSReceiverDetails", typeof(GPSReceiverDetails))]
        [XmlElement("GPSAntennaDetails", typeof(GPSAntennaDetails))]
        public object Item { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class GPSReceiverDetails
    {
        /// <summary>
        /// Receiver details are plain strings; null ones are left out on write.
        /// </summary>
        [XmlAttribute("id")] public string id { get; set; }
        [XmlAttribute("manufacturer")] public string manufacturer { get; set; }
        [XmlAttribute("model")] public string model { get; set; }
        [XmlAttribute("serialNumber")] public string serialNumber { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class GPSAntennaDetails
    {
        [XmlAttribute("id")] public string id { get; set; }
        [XmlAttribute("manufacturer")] public string manufacturer { get; set; }
        [XmlAttribute("model")] public string model { get; set; }
        [XmlAttribute("serialNumber")] public string serialNumber { get; set; }
        /// <summary>
        /// Each position value is a double paired with a Specified flag, so a reading of 0 can be
        /// written deliberately, and an absent value reads back as 0 with its flag false.
        /// </summary>
        [XmlAttribute("latitude")] public double latitude { get; set; }
        [XmlIgnore] public bool latitudeSpecified { get; set; }
        [XmlAttribute("longitude")] public double longitude { get; set; }
        [XmlIgnore] public bool longitudeSpecified { get; set; }
        [XmlAttribute("altitude")] public double altitude { get; set; }
        [XmlIgnore] public bool altitudeSpecified { get; set; }
        /// <summary>
        /// The XML attribute name is the string given here. XmlSerializer matches names exactly and
        /// case-sensitively, so input spelled any other way is ignored on read.
        /// </summary>
        [XmlAttribute("ellipsiodalHeight")] public double ellipsiodalHeight { get; set; }
        [XmlIgnore] public bool ellipsiodalHeightSpecified { get; set; }
        [XmlAttribute("orthometricHeight")] public double orthometricHeight { get; set; }
        [XmlIgnore] public bool orthometricHeightSpecified { get; set; }
    }

    /// <summary>
    /// FieldNote maps the element's text content rather than an attribute.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class FieldNote
    {
        /// <summary>
        /// The whole text of a FieldNote element lands in Note as one string.
        /// </summary>
        [XmlText] public string Note { get; set; }
    }

    /// <summary>
    /// CgPoints can nest: a group holds points and further groups. Code that must reach every point
    /// has to recurse into CgPoints1 as well as read CgPoint.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class CgPoints
    {
        /// <summary>
        /// XmlElement on an array means no wrapper element: each CgPoint child sits directly under
        /// CgPoints. On write, all CgPoint elements of a group are emitted before its nested
        /// groups, following member order.
        /// </summary>
        [XmlElement("CgPoint")] public CgPoint[] CgPoint { get; set; }
        /// <summary>
        /// The element name comes from XmlElement("CgPoints"), not from the property name, so
        /// renaming CgPoints1 does not change the XML.
        /// </summary>
        [XmlElement("CgPoints")] public CgPoints[] CgPoints1 { get; set; }
        [XmlAttribute("name")] public string name { get; set; }
        [XmlAttribute("desc")] public string desc { get; set; }
        [XmlAttribute("code")] public string code { get; set; }
        [XmlAttribute("state")] public stateType state { get; set; }
        [XmlIgnore] public bool stateSpecified { get; set; }
        /// <summary>
        /// Although zoneNumber is a string, it is written only when zoneNumberSpecified is true;
        /// setting "12" alone emits nothing.
        /// </summary>
        [XmlAttribute("zoneNumber")] public string zoneNumber { get; set; }
        [XmlIgnore] public bool zoneNumberSpecified { get; set; }
        /// <summary>
        /// DTMAttribute uses the Specified pattern; unset, it would otherwise be written as "null",
        /// the enum's zero member.
        /// </summary>
        [XmlAttribute("DTMAttribute")] public DTMAttributeType DTMAttribute { get; set; }
        [XmlIgnore] public bool DTMAttributeSpecified { get; set; }
    }

    /// <summary>
    /// PointType is a named, non-anonymous type so that CgPoint can derive from it. Its attributes
    /// are added to whatever it inherits, and all of them are serialized on each CgPoint.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public class PointType : Point
    {
        [XmlAttribute("name")] public string name { get; set; }
        [XmlAttribute("desc")] public string desc { get; set; }
        [XmlAttribute("code")] public string code { get; set; }
        [XmlAttribute("state")] public stateType state { get; set; }
        [XmlIgnore] public bool stateSpecified { get; set; }
        /// <summary>
        /// pntRef is a plain string attribute, passed through unchanged.
        /// </summary>
        [XmlAttribute("pntRef")] public string pntRef { get; set; }
        /// <summary>
        /// role uses surveyRoleType, which has no resection member; reading role="resection" makes
        /// deserialization throw.
        /// </summary>
        [XmlAttribute("role")] public surveyRoleType role { get; set; }
        [XmlIgnore] public bool roleSpecified { get; set; }
        [XmlAttribute("DTMAttribute")] public DTMAttributeType DTMAttribute { get; set; }
        [XmlIgnore] public bool DTMAttributeSpecified { get; set; }
        /// <summary>
        /// Timestamps are raw strings gated by their flags, so unset flags drop even non-null
        /// values on write.
        /// </summary>
        [XmlAttribute("timeStamp")] public string timeStamp { get; set; }
        [XmlIgnore] public bool timeStampSpecified { get; set; }
        [XmlAttribute("determinedTimeStamp")] public string determinedTimeStamp { get; set; }
        [XmlIgnore] public bool determinedTimeStampSpecified { get; set; }
        /// <summary>
        /// Latitude and longitude each carry their own flag, so one can be written without the
        /// other.
        /// </summary>
        [XmlAttribute("latitude")] public double latitude { get; set; }
        [XmlIgnore] public bool latitudeSpecified { get; set; }
        [XmlAttribute("longitude")] public double longitude { get; set; }
        [XmlIgnore] public bool longitudeSpecified { get; set; }
        /// <summary>
        /// Standard errors are optional doubles; check each flag before treating 0 as a real error
        /// value.
        /// </summary>
        [XmlAttribute("northingStdError")] public double northingStdError { get; set; }
        [XmlIgnore] public bool northingStdErrorSpecified { get; set; }
        [XmlAttribute("eastingStdError")] public double eastingStdError { get; set; }
        [XmlIgnore] public bool eastingStdErrorSpecified { get; set; }
        [XmlAttribute("elevationStdError")] public double elevationStdError { get; set; }
        [XmlIgnore] public bool elevationStdErrorSpecified { get; set; }
    }

    /// <summary>
    /// CgPoint adds point-level attributes to those of PointType and is the element type the
    /// CgPoint array of CgPoints holds.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    [XmlRoot(Namespace = "http://www.landxml.org/schema/LandXML-1.2", IsNullable = false)]
    public class CgPoint : PointType
    {
        [XmlAttribute("oID")] public string oID { get; set; }
        /// <summary>
        /// pntSurv uses survPntType, which includes resection. A resection point can be stored
        /// here, though role cannot hold that value.
        /// </summary>
        [XmlAttribute("pntSurv")] public survPntType pntSurv { get; set; }
        [XmlIgnore] public bool pntSurvSpecified { get; set; }
        /// <summary>
        /// A string with a Specified flag; both must be set for the attribute to be written.
        /// </summary>
        [XmlAttribute("zoneNumber")] public string zoneNumber { get; set; }
        [XmlIgnore] public bool zoneNumberSpecified { get; set; }
        [XmlAttribute("surveyOrder")] public string surveyOrder { get; set; }
        [XmlAttribute("surveyHorizontalOrder")] public string surveyHorizontalOrder { get; set; }
        [XmlAttribute("surveyVerticalOrder")] public string surveyVerticalOrder { get; set; }
        /// <summary>
        /// Uncertainty values use the attribute names exactly as written here. Input whose
        /// attribute names are spelled differently is ignored rather than rejected.
        /// </summary>
        [XmlAttribute("positionalUncertainity")] public double positionalUncertainity { get; set; }
        [XmlIgnore] public bool positionalUncertainitySpecified { get; set; }
        [XmlAttribute("localUncertainity")] public double localUncertainity { get; set; }
        [XmlIgnore] public bool localUncertainitySpecified { get; set; }
    }

    /// <summary>
    /// Enum values are written and read as member names. Text matching no member makes
    /// deserialization throw, and a member's position sets what an unset, unflagged property emits.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum stateType
    {
        abandoned,
        destroyed,
        existing,
        proposed,
    }

    /// <summary>
    /// The zero member, control, is what an unset role would carry, which is why role is gated by
    /// roleSpecified.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum surveyRoleType
    {
        control,
        sideshot,
        traverse,
        unknown,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum survPntType
    {
        control,
        sideshot,
        traverse,
        resection,
        unknown,
    }

    /// <summary>
    /// surveyType is written only when typeSpecified is true; otherwise the zero member compiled
    /// would be emitted.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum surveyType
    {
        compiled,
        computed,
        field,
        surveyed,
        unknown,
    }

    /// <summary>
    /// The zero member, normal, is likewise what an unset purpose would write without
    /// purposeSpecified.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum purposeType
    {
        normal,
        easement,
        restriction,
        information,
        adjustment,
        covenant,
    }

    /// <summary>
    /// The @ prefix escapes C# keywords; the XML text is still "null" and "void".
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum DTMAttributeType
    {
        @null,
        @void,
        hide,
        show,
    }

    /// <summary>
    /// XmlEnum maps text containing spaces onto identifiers: "decimal degrees" becomes
    /// decimaldegrees. Input reading "decimaldegrees" with no space matches no value and fails.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum angularType
    {
        radians,
        grads,
        [XmlEnum("decimal degrees")] decimaldegrees,
        [XmlEnum("decimal dd.mm.ss")] decimalddmmss,
    }

    /// <summary>
    /// This type is separate from angularType but has identical members and texts, so values must
    /// be converted by name or number, not assigned directly.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum latLongAngularType
    {
        radians,
        grads,
        [XmlEnum("decimal degrees")] decimaldegrees,
        [XmlEnum("decimal dd.mm.ss")] decimalddmmss,
    }

    /// <summary>
    /// Reordering members of these unit enums changes which unit an unset Metric attribute writes,
    /// since the zero member is the default.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metArea
    {
        hectare,
        squareMeter,
        squareMillimeter,
        squareCentimeter,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metLinear
    {
        millimeter,
        centimeter,
        meter,
        kilometer,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metVolume
    {
        cubicMeter,
        liter,
        hectareMeter,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metTemperature
    {
        celsius,
        kelvin,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metPressure
    {
        /// <summary>
        /// Member names are written verbatim, case included, so the attribute text is "HPA", not
        /// "hpa".
        /// </summary>
        HPA,
        milliBars,
        mmHG,
        millimeterHG,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metDiameter
    {
        millimeter,
        centimeter,
        meter,
        kilometer,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metWidth
    {
        millimeter,
        centimeter,
        meter,
        kilometer,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metHeight
    {
        millimeter,
        centimeter,
        meter,
        kilometer,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metVelocity
    {
        metersPerSecond,
        kilometersPerHour,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum metFlow
    {
        cubicMeterSecond,
        literPerSecond,
        literPerMinute,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impArea
    {
        acre,
        squareFoot,
        squareInch,
        squareMiles,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impLinear
    {
        /// <summary>
        /// foot is the zero member, so an unset Imperial linearUnit writes "foot" rather than
        /// "USSurveyFoot".
        /// </summary>
        foot,
        USSurveyFoot,
        inch,
        mile,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impVolume
    {
        cubicFeet,
        cubicInch,
        cubicYard,
        acreFeet,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impTemperature
    {
        fahrenheit,
        kelvin,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impPressure
    {
        inHG,
        inchHG,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impDiameter
    {
        foot,
        USSurveyFoot,
        inch,
        mile,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impWidth
    {
        foot,
        USSurveyFoot,
        inch,
        mile,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impHeight
    {
        foot,
        USSurveyFoot,
        inch,
        mile,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impVelocity
    {
        feetPerSecond,
        milesPerHour,
    }

    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum impFlow
    {
        /// <summary>
        /// Underscored names are written as they stand, for example "US_gallonPerDay", since no
        /// XmlEnum renames them.
        /// </summary>
        US_gallonPerDay,
        IMP_gallonPerDay,
        cubicFeetDay,
        US_gallonPerMinute,
        IMP_gallonPerMinute,
        acreFeetDay,
        cubicFeetSecond,
    }

    /// <summary>
    /// elevationType is shared by Metric and Imperial, so both default to meter when elevationUnit
    /// is never set.
    /// </summary>
    [XmlType(Namespace = "http://www.landxml.org/schema/LandXML-1.2")]
    public enum elevationType
    {
        meter,
        kilometer,
        feet,
        miles,
    }

}
