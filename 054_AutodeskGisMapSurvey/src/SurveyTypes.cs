// The survey add-on's own enums and interfaces that its files use, written from their callers
// (members only as far as they are called).
using System;
using System.Collections;
using Autodesk.Gis.Map.Shared.AsciiImport;

namespace Autodesk.Gis.Map.Survey
{
    /// <summary>The kind of engine object an engine event or a clipboard item refers to.</summary>
    public enum SurveyEngineObjectType
    {
        None,
        Engine,
        DataStore,
        Project,
        Survey,
        PointGroup,
        Point,
        ReferencePoint,
        // The panel's name (SurveyObjectType) for the data store's ungrouped points, sent with id 0.
        Undefined = None
    }

    /// <summary>The COGO function a create-point command is followed by.</summary>
    public enum SurveyEngineCOGOOperationType
    {
        None,
        // A new point is made by the create-point command alone, with no COGO function after it.
        NewPoint = None,
        COGOPoint,
        CGO,
        Inverse,
        OrthogonalOffset,
        BearingBearing,
        DistanceDistance,
        BearingDistance,
        AzimuthDistance,
        DeflectionDistance,
        AngleDistance,
        InverseReport,
        Last,
        // The names 008's grid gives a new point and a COGO point.
        AcDbSurveyCogoOpCreatePoint = NewPoint,
        AcDbSurveyCogoOpCreateBestFitNew = COGOPoint
    }

    /// <summary>The long-running engine operation that a heavy-operation event announces.</summary>
    public enum HeavyOperationType
    {
        Refresh,
        CopyPoints,
        CopyReferencePoints,
        DeleteAllPoints,
        DeletePointGroup,
        DeletePointGroupPoints,
        DeletePointList,
        DeletePoints,
        DeleteProject,
        DeleteProjectUnclassifiedPoints,
        DeleteSurvey,
        DeleteSurveyUnclassifiedPoints,
        DeleteUnclassifiedPoints,
        RemoveAllPointGroupPoints,
        RemovePointGroup,
        RemovePointGroupPoints,
        RemovePointsFromDataStore,
        RemovePointsFromPointGroup,
        RemovePointsFromProject,
        RemovePointsFromSurvey,
        RemoveProject,
        RemoveProjectPoints,
        RemoveSurvey,
        RemoveSurveyPoints
    }

    /// <summary>The parent whose unclassified group takes a group's points.</summary>
    public enum EnforcedParentType
    {
        None,
        Project
    }

    /// <summary>Raised by the update manager around its own commits.</summary>
    public delegate void BeforeCommitSaveHandler(object sender);
    public delegate void AfterCommitSaveHandler(object sender);

    /// <summary>
    /// Type description of the LandXML root classes: the default reflection-based description.
    /// </summary>
    public class SurveyTypeDescriptionProvider : System.ComponentModel.TypeDescriptionProvider
    {
        public SurveyTypeDescriptionProvider()
            : base(System.ComponentModel.TypeDescriptor.GetProvider(typeof(object)))
        {
        }
    }

    /// <summary>Typed list of SurveyCoordinateSystem, as the other survey object collections.</summary>
    public class SurveyCoordinateSystemCollection : CollectionBase
    {
        public int Add(SurveyCoordinateSystem item) { return List.Add(item); }
        public SurveyCoordinateSystem this[int index]
        {
            get { return (SurveyCoordinateSystem)List[index]; }
            set { List[index] = value; }
        }
    }

    /// <summary>Whether the survey layer is in direct update (edit) mode.</summary>
    public interface IDirectUpdateModeStatus
    {
        bool DirectUpdateMode { get; }
    }

    /// <summary>Marks a property of a survey object as one of its stored, exposed values.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class SurveyPropertyAttribute : Attribute
    {
        public SurveyPropertyAttribute() { }
    }
}

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>The survey object kinds the import/export and the UI wrappers deal with. The wrappers
    /// (116) and the panel's tree (102) name a kind by its survey name, the writer and the menus by
    /// its short name: both names are one kind. The panel reads its data store root under five names
    /// and a project also as LandXmlDocument. (Mono names these two values Undefined and Project, as
    /// the panel's visibility command reads them.)</summary>
    public enum SurveyObjectType
    {
        Database,
        SurveyDataStore = Database,
        Undefined = Database,
        NoneSelected = Database,
        DataStore = Database,
        LandXmlDocument,
        Project = LandXmlDocument,
        SurveyProject = Project,
        Survey,
        PointGroup,
        SurveyPointGroup = PointGroup,
        Point,
        SurveyPoint = Point,
        Application,
        SurveyApplication = Application,
        CoordinateSystem,
        SurveyCoordinateSystem = CoordinateSystem,
        Units,
        SurveyUnits = Units,
        FieldBook,
        FieldNote,
        Note,
        GPSAntennaDetails,
        GPSAntenna = GPSAntennaDetails,
        GPSReceiverDetails,
        GPSReceiver = GPSReceiverDetails,
        InstrumentDetails,
        Instrument = InstrumentDetails
    }

    /// <summary>The LandXML schema version of a file or of an export: the version number times 100.</summary>
    public enum LandXmlFormatType
    {
        None = 0,
        LandXml100 = 100,
        LandXml110 = 110,
        LandXml120 = 120
    }

    /// <summary>What a format can be used for.</summary>
    public enum SvIoOperationType
    {
        None,
        Unknown,
        Import,
        Export,
        ImportExport
    }

    /// <summary>Which measures (units, coordinate system) a format carries.</summary>
    [Flags]
    public enum SvMeasureType
    {
        None = 0,
        Units = 1,
        CoordinateSystem = 2
    }

    /// <summary>A file format of an import/export handler.</summary>
    public interface ISvIoFormat
    {
        string Name { get; set; }
        string Info { get; set; }
        string Key { get; set; }
        string[] Formats { get; set; }
        string Description { get; set; }
        string Title { get; set; }
        bool SupportsPreview { get; set; }
        object GetInfoFile(string fileName);
        SvIoOperationType IoOperationType { get; }
        ICancelHandler CancelHandler { get; set; }
        SvMeasureType SupportedMeasures { get; }
    }

    /// <summary>An import/export handler of a plug-in assembly (found by scanning for this interface).</summary>
    public interface ISvImportExportHandler
    {
        bool AccumulateExceptions { get; set; }
        Exception[] Exceptions { get; }
        bool Import(SvObjectWriter handler, string fileName, ISvIoFormat format);
        IPreviewDataReader ImportPreview(string fileName, ISvIoFormat format);
        bool Export(SvObjectReader handler, string fileName, ISvIoFormat format);
        bool GetFileMeasures(string fileName, ISvIoFormat format, ref SvUnits units, ref SvCoordinateSystem coordSys);
        ISvIoFormat[] SupportedFormats { get; }
    }

    /// <summary>Result of a check on a survey object (the extension's Io wrappers refuse writes with it).</summary>
    public enum SurveyErrorCode
    {
        Ok,
        InvalidIoOperation,
    }

    /// <summary>A survey object wrapped for import/export.</summary>
    public interface ISurveyIoObject
    {
        void AddObject(string name, object value);
        object SurveyObject { get; }
        SurveyObjectType SurveyObjectType { get; }
        bool ObjectCommited { get; set; }
        void Save();
    }

    /// <summary>Converts imported or exported coordinates and elevations.</summary>
    public interface ICoordUnitsConverter : ICoordUnitsConverterBase
    {
        SvUnits ImportUnits { get; }
        SvUnits ExportUnits { get; }
        SvCoordinateSystem SourceCoordSys { get; }
        SvCoordinateSystem DestinationCoordSys { get; }
    }

    /// <summary>Angular units of a LandXML file.</summary>
    public enum SvAngularType
    {
        radians,
        grads,
        [System.Xml.Serialization.XmlEnum("decimal degrees")]
        decimal_degrees,
        [System.Xml.Serialization.XmlEnum("decimal dd.mm.ss")]
        decimal_dd_mm_ss
    }

    /// <summary>Elevation units of a LandXML file.</summary>
    public enum SvElevationType
    {
        meter,
        kilometer,
        feet,
        miles,
        [System.Xml.Serialization.XmlEnum("USSurveyFoot")]
        USSurveyFoot
    }

    /// <summary>The units a file declares (or an export writes).</summary>
    public class SvUnits
    {
        public SvAngularType AngularType { get; set; } = SvAngularType.decimal_degrees;
        private LinearType linearType = LinearType.Meter;

        /// <summary>The linear unit; LinearSpecified tells whether one was set.</summary>
        public LinearType LinearType
        {
            get { return linearType; }
            set { linearType = value; LinearSpecified = true; }
        }

        public bool LinearSpecified { get; private set; }
        public SvElevationType ElevationType { get; set; } = SvElevationType.meter;
    }

    /// <summary>The coordinate system a file declares (or an export writes).</summary>
    public class SvCoordinateSystem
    {
        public SvCoordinateSystem() { }
        public SvCoordinateSystem(string name) { Name = name; }
        public string Name { get; set; }
        public string Description { get; set; }
        public string EpsgCode { get; set; }
        public string WktCode { get; set; }
        public string Datum { get; set; }
        public string FileLocation { get; set; }
        public string Ellipsoid { get; set; }
        public string GeographicCoordinateSystemName { get; set; }
        public string ProjectedCoordinateSystemName { get; set; }
        public string HorizontalCoordSysName { get; set; }
    }
}

namespace Autodesk.Gis.Map.Survey.ImportExport.Utils
{
    /// <summary>A processor run by an import/export handler.</summary>
    public interface IImportExportProcessor
    {
        void CheckThrowOperationCancelled();
        bool IsOperationCanceled { get; }
        bool AccumulateExceptions { get; set; }
        SvObjectWriter WriteHandler { get; set; }
        SvObjectReader ReadHandler { get; set; }
        ICancelHandler CancelHandler { get; set; }
        bool RunProcess(string name, object objToProcess, ArrayList exceptionsList);
    }

    /// <summary>Copies the values of one survey object (or file object) onto another.</summary>
    public interface IObjectUpdater
    {
        void UpdateFromTo(object source, object target);
    }

    /// <summary>Wraps survey objects for import/export (the extension assembly's generator).</summary>
    public interface IImportExportObjectCreator
    {
        SurveyIoObject GenerateIoObject(object obj);
        SurveyIoObject GenerateIoObject(object obj, bool readOnly);
        SurveyIoObject GenerateIoObject(object obj, ICoordUnitsConverter converter, bool readOnly);
        SurveyIoObject GenerateIoObject(object obj, ICoordUnitsConverter converter);
    }

    /// <summary>The extension assembly's factory, found by this interface's name.</summary>
    public interface IFactoryBaseObjectGenerator
    {
        object ObjectGenerator { get; }
        IObjectUpdater ObjectUpdater { get; }
    }
}

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml
{
    using Autodesk.Gis.Map.Survey.ImportExport.Utils;

    /// <summary>A LandXML import or export processor of one schema version.</summary>
    internal interface ILandXmlIeProcessor : IImportExportProcessor
    {
        LandXmlFormatType Version { get; set; }
    }
}
