// The typed DataSet of the survey data store: one table per
// feature class of the survey schema, named after it, with one column per property; a point's
// geometry is kept as its X, Y, Z columns. Typed getters throw on a null value, as generated
// typed DataSets do. A new row's ObjectId counts down from -1 until the store gives it its own; a new
// point group is visible, a new point not yet fully loaded.
using System;
using System.Data;

namespace Autodesk.Gis.Map.Survey
{
    public partial class SurveyDB
    {
        /// <summary>
        /// Builds a fresh column on each call because a DataColumn can belong to only one table.
        /// Sharing one instance among the twelve table constructors would make the second
        /// Columns.Add throw.
        /// </summary>
        private static DataColumn NewObjectIdColumn()
        {
            // Seed and step are both -1, and each table gets its own column, so each table keeps
            // its own counter. After two new SurveyPoint rows and one new Survey row, the ids are
            // -1 and -2 in SurveyPoint and -1 in Survey, so an id is unique only within its table.
            return new DataColumn("ObjectId", typeof(long)) { AutoIncrement = true, AutoIncrementSeed = -1, AutoIncrementStep = -1 };
        }

        /// <summary>
        /// Handler shape for ApplicationDataTable.ApplicationRowChanged. The sender is the table
        /// that raised the event, and e carries the typed row and the DataRowAction reported by the
        /// base event.
        /// </summary>
        public delegate void ApplicationRowChangeEventHandler(object sender, ApplicationRowChangeEvent e);
        /// <summary>
        /// Handler shape for CoordinateSystemDataTable.CoordinateSystemRowChanged, with the same
        /// sender and argument roles as the Application handler above.
        /// </summary>
        public delegate void CoordinateSystemRowChangeEventHandler(object sender, CoordinateSystemRowChangeEvent e);
        /// <summary>
        /// Each field holds the one table instance that the constructor creates and adds to Tables.
        /// No code in this file reassigns the fields, so a typed property and Tables[name] reach
        /// the same object.
        /// </summary>
        private ProjectDataTable tableProject;
        private SurveyDataTable tableSurvey;
        private PointGroupDataTable tablePointGroup;
        /// <summary>
        /// The PointId and GroupId columns of this table are longs, the same type as the ObjectId
        /// of SurveyPoint and PointGroup, but no DataRelation joins them.
        /// </summary>
        private PointGroupListDataTable tablePointGroupList;
        private SurveyPointDataTable tableSurveyPoint;
        private ApplicationDataTable tableApplication;
        private CoordinateSystemDataTable tableCoordinateSystem;
        private FieldNoteDataTable tableFieldNote;
        private GPSAntennaDetailsDataTable tableGPSAntennaDetails;
        private GPSReceiverDetailsDataTable tableGPSReceiverDetails;
        private InstrumentDetailsDataTable tableInstrumentDetails;
        /// <summary>
        /// Units is the last table the constructor adds, so it sits at Tables index 11.
        /// </summary>
        private UnitsDataTable tableUnits;

        /// <summary>
        /// Adds the twelve tables in a fixed order, so Tables[0] is Project and Tables[11] is
        /// Units, and code that indexes Tables by position depends on it. No DataRelation, unique
        /// constraint or primary key is created, so the link columns are never checked against the
        /// rows they name, and Rows.Find on any table throws MissingPrimaryKeyException.
        /// </summary>
        public SurveyDB()
        {
            // DataSetName is used as the root element name when the set is written as XML.
            DataSetName = "SurveyDB";
            tableProject = new ProjectDataTable();
            // Adding a table whose TableName is already in the set throws DuplicateNameException.
            // The twelve names set by the table constructors are all distinct, so this order of
            // adds succeeds.
            Tables.Add(tableProject);
            tableSurvey = new SurveyDataTable();
            Tables.Add(tableSurvey);
            tablePointGroup = new PointGroupDataTable();
            Tables.Add(tablePointGroup);
            tablePointGroupList = new PointGroupListDataTable();
            Tables.Add(tablePointGroupList);
            tableSurveyPoint = new SurveyPointDataTable();
            Tables.Add(tableSurveyPoint);
            tableApplication = new ApplicationDataTable();
            Tables.Add(tableApplication);
            tableCoordinateSystem = new CoordinateSystemDataTable();
            Tables.Add(tableCoordinateSystem);
            tableFieldNote = new FieldNoteDataTable();
            Tables.Add(tableFieldNote);
            tableGPSAntennaDetails = new GPSAntennaDetailsDataTable();
            Tables.Add(tableGPSAntennaDetails);
            tableGPSReceiverDetails = new GPSReceiverDetailsDataTable();
            Tables.Add(tableGPSReceiverDetails);
            tableInstrumentDetails = new InstrumentDetailsDataTable();
            Tables.Add(tableInstrumentDetails);
            tableUnits = new UnitsDataTable();
            Tables.Add(tableUnits);
        }

        /// <summary>
        /// Each property returns its field as is, with no lookup in Tables, so changing a table's
        /// TableName later does not change what the property returns.
        /// </summary>
        public ProjectDataTable Project { get { return tableProject; } }
        public SurveyDataTable Survey { get { return tableSurvey; } }
        public PointGroupDataTable PointGroup { get { return tablePointGroup; } }
        public PointGroupListDataTable PointGroupList { get { return tablePointGroupList; } }
        public SurveyPointDataTable SurveyPoint { get { return tableSurveyPoint; } }
        public ApplicationDataTable Application { get { return tableApplication; } }
        public CoordinateSystemDataTable CoordinateSystem { get { return tableCoordinateSystem; } }
        public FieldNoteDataTable FieldNote { get { return tableFieldNote; } }
        public GPSAntennaDetailsDataTable GPSAntennaDetails { get { return tableGPSAntennaDetails; } }
        public GPSReceiverDetailsDataTable GPSReceiverDetails { get { return tableGPSReceiverDetails; } }
        public InstrumentDetailsDataTable InstrumentDetails { get { return tableInstrumentDetails; } }
        public UnitsDataTable Units { get { return tableUnits; } }

        /// <summary>
        /// Shared read path for every typed getter except ExtendedProperties. It reads the cell by
        /// name and returns the boxed value. The caller's unboxing cast, such as (long) or (short),
        /// works only because the column's DataType makes the stored box exactly that type, so
        /// changing a column type without changing the matching cast gives InvalidCastException.
        /// </summary>
        private static object Typed(DataRow row, string column)
        {
            // The indexer throws before the DBNull test in two cases. A column name that is not in
            // the table throws ArgumentException, and reading a deleted row's default version
            // throws DeletedRowInaccessibleException.
            object value = row[column];
            // Testing for DBNull before the cast means a caller gets a StrongTypingException that
            // names the column, not an InvalidCastException from unboxing DBNull.Value. A caller
            // that must probe a cell first can call row.IsNull with the same column name.
            if (value is DBNull)
            {
                // Example: reading Name from a Project row that was never given a name produces
                // "The value for column 'Name' in table 'Project' is DBNull." The message relies
                // on row.Table, which is set for rows built by the typed New...Row methods, even
                // before they are added.
                throw new StrongTypingException("The value for column '" + column + "' in table '" + row.Table.TableName + "' is DBNull.", null);
            }
            return value;
        }

        public partial class ProjectDataTable : DataTable
        {
            /// <summary>
            /// Defines twelve columns, with ObjectId at index 0 and ExtendedProperties at index 11.
            /// Positional access through ItemArray follows the order of these Add calls, so
            /// inserting a column shifts every later index.
            /// </summary>
            public ProjectDataTable() : base()
            {
                TableName = "Project";
                // ObjectId is the only auto-numbered column. The other eleven have no
                // DefaultValue, so they start as DBNull on a new row and their typed getters throw
                // until a value is set.
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("Name", typeof(string)));
                Columns.Add(new DataColumn("Description", typeof(string)));
                Columns.Add(new DataColumn("State", typeof(string)));
                // TimeStamp is a DateTime column with no default, so a new project has no time
                // until the caller sets one.
                Columns.Add(new DataColumn("TimeStamp", typeof(System.DateTime)));
                Columns.Add(new DataColumn("VersionInfo", typeof(string)));
                Columns.Add(new DataColumn("Language", typeof(string)));
                // A plain bool column with no default, so on a new Project row the ReadOnly getter
                // throws rather than returning false.
                Columns.Add(new DataColumn("ReadOnly", typeof(bool)));
                // An int column, unlike the long ObjectId. The typed property unboxes to int, and
                // a value written through the indexer is converted to Int32, so it must fit that
                // range.
                Columns.Add(new DataColumn("LandXmlId", typeof(int)));
                Columns.Add(new DataColumn("FileName", typeof(string)));
                // CRC is kept as text; no code in this file computes or checks it against
                // anything.
                Columns.Add(new DataColumn("CRC", typeof(string)));
                // Typed as object, so the column accepts any value without conversion. This data
                // column is a different thing from the ExtendedProperties PropertyCollection that
                // every DataTable exposes as a member.
                Columns.Add(new DataColumn("ExtendedProperties", typeof(object)));
            }

            /// <summary>
            /// Column accessors look the column up by name on every call. DataColumnCollection
            /// returns null for an unknown name, so renaming a column in the constructor makes its
            /// accessor return null instead of throwing.
            /// </summary>
            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn DescriptionColumn { get { return Columns["Description"]; } }
            public DataColumn StateColumn { get { return Columns["State"]; } }
            public DataColumn TimeStampColumn { get { return Columns["TimeStamp"]; } }
            public DataColumn VersionInfoColumn { get { return Columns["VersionInfo"]; } }
            public DataColumn LanguageColumn { get { return Columns["Language"]; } }
            public DataColumn ReadOnlyColumn { get { return Columns["ReadOnly"]; } }
            public DataColumn LandXmlIdColumn { get { return Columns["LandXmlId"]; } }
            public DataColumn FileNameColumn { get { return Columns["FileName"]; } }
            public DataColumn CRCColumn { get { return Columns["CRC"]; } }
            public DataColumn ExtendedPropertiesColumn { get { return Columns["ExtendedProperties"]; } }

            /// <summary>
            /// Returns a detached row that has its Table set but is not in Rows, and raises no
            /// ProjectRowChanged until it is passed to Rows.Add. The cast holds because
            /// NewRowFromBuilder builds only ProjectRow.
            /// </summary>
            public ProjectRow NewProjectRow() { return (ProjectRow)NewRow(); }
            /// <summary>
            /// DataTable calls this override whenever it materialises a row, so every row held by
            /// this table is a ProjectRow. The casts in NewProjectRow and OnRowChanged depend on
            /// that.
            /// </summary>
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ProjectRow(builder); }
            /// <summary>
            /// Reported to DataTable so that the row arrays it builds are ProjectRow arrays and can
            /// be cast to ProjectRow[].
            /// </summary>
            protected override Type GetRowType() { return typeof(ProjectRow); }
            /// <summary>
            /// Used when the framework needs a new empty instance of this table, as in Clone and
            /// Copy, so that copies come back as ProjectDataTable with their typed members.
            /// </summary>
            protected override DataTable CreateInstance() { return new ProjectDataTable(); }
            /// <summary>
            /// Runs after a row change has been accepted. base.OnRowChanged raises the untyped
            /// RowChanged first and then the typed event fires, so RowChanged handlers always see a
            /// change before ProjectRowChanged handlers do. If a RowChanged handler throws, the
            /// typed event is not raised.
            /// </summary>
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The null-conditional call skips building the event object when nothing is
                // subscribed. A Delete call is reported through RowDeleting and RowDeleted rather
                // than through RowChanged, so this event does not announce the deletion itself.
                ProjectRowChanged?.Invoke(this, new ProjectRowChangeEvent((ProjectRow)e.Row, e.Action));
            }
            /// <summary>
            /// Typed counterpart of RowChanged for this one table; a subscriber here sees nothing
            /// from the other eleven tables.
            /// </summary>
            public event ProjectRowChangeEventHandler ProjectRowChanged;
        }

        public partial class ProjectRow : DataRow
        {
            /// <summary>
            /// The constructor is internal, so code outside the assembly can get a ProjectRow only
            /// through the table. That keeps every ProjectRow tied to a ProjectDataTable.
            /// </summary>
            internal ProjectRow(DataRowBuilder rb) : base(rb) { }
            /// <summary>
            /// The setter accepts any long. ObjectId is neither a key nor constrained, so nothing
            /// here stops two rows from holding the same id.
            /// </summary>
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            /// <summary>
            /// String getters throw on DBNull instead of returning null. A stored empty string
            /// comes back unchanged.
            /// </summary>
            public string Name { get { return (string)Typed(this, "Name"); } set { this["Name"] = value; } }
            public string Description { get { return (string)Typed(this, "Description"); } set { this["Description"] = value; } }
            public string State { get { return (string)Typed(this, "State"); } set { this["State"] = value; } }
            /// <summary>
            /// For value-type properties like this one, the typed setter cannot clear the cell. To
            /// make it empty again, assign DBNull.Value through the row indexer.
            /// </summary>
            public System.DateTime TimeStamp { get { return (System.DateTime)Typed(this, "TimeStamp"); } set { this["TimeStamp"] = value; } }
            public string VersionInfo { get { return (string)Typed(this, "VersionInfo"); } set { this["VersionInfo"] = value; } }
            public string Language { get { return (string)Typed(this, "Language"); } set { this["Language"] = value; } }
            /// <summary>
            /// Reads through Typed like the other value columns, so callers that need a false
            /// fallback must test IsNull first.
            /// </summary>
            public bool ReadOnly { get { return (bool)Typed(this, "ReadOnly"); } set { this["ReadOnly"] = value; } }
            public int LandXmlId { get { return (int)Typed(this, "LandXmlId"); } set { this["LandXmlId"] = value; } }
            public string FileName { get { return (string)Typed(this, "FileName"); } set { this["FileName"] = value; } }
            public string CRC { get { return (string)Typed(this, "CRC"); } set { this["CRC"] = value; } }
            /// <summary>
            /// The only Project getter that skips Typed. It returns the raw cell, so an unset value
            /// comes back as DBNull.Value rather than throwing, and callers must check for it
            /// before casting.
            /// </summary>
            public object ExtendedProperties { get { return this["ExtendedProperties"]; } set { this["ExtendedProperties"] = value; } }
        }

        /// <summary>
        /// Immutable pair of row and action, built by OnRowChanged. Its private setters stop a
        /// handler from swapping the row or action that later handlers will see.
        /// </summary>
        public class ProjectRowChangeEvent : EventArgs
        {
            public ProjectRowChangeEvent(ProjectRow row, DataRowAction action) { Row = row; Action = action; }
            public ProjectRow Row { get; private set; }
            /// <summary>
            /// Carries the action the base event reported, for example Add after Rows.Add, or
            /// Change after a setter runs outside BeginEdit and EndEdit on a row already in the
            /// table.
            /// </summary>
            public DataRowAction Action { get; private set; }
        }

        public partial class SurveyDataTable : DataTable
        {
            /// <summary>
            /// Thirty-five columns. ProjectId at index 1 is the only link column. Survey has no
            /// SurveyId column of its own, so the SurveyId columns of other tables relate to this
            /// ObjectId by value alone.
            /// </summary>
            public SurveyDataTable() : base()
            {
                TableName = "Survey";
                Columns.Add(NewObjectIdColumn());
                // A plain long with no default, so a new survey holds DBNull here until the caller
                // copies in a project's ObjectId, which may still be negative. Because no relation
                // is defined, replacing that project's id later does not update this value.
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("Name", typeof(string)));
                Columns.Add(new DataColumn("Description", typeof(string)));
                Columns.Add(new DataColumn("Class", typeof(string)));
                // ApplySeaLevelCorrection and ApplyAtmosphericCorrection are bool flags with no
                // default. Their getters throw on a new row until the flags are set.
                Columns.Add(new DataColumn("ApplySeaLevelCorrection", typeof(bool)));
                Columns.Add(new DataColumn("ApplyAtmosphericCorrection", typeof(bool)));
                Columns.Add(new DataColumn("CommunityTitleSchemeName", typeof(string)));
                Columns.Add(new DataColumn("CommunityTitleSchemeNo", typeof(int)));
                // CombinedFactor, ScaleFactor and SeaLevelCorrectionFactor are stored
                // independently; no code here derives one from the others.
                Columns.Add(new DataColumn("CombinedFactor", typeof(double)));
                Columns.Add(new DataColumn("County", typeof(string)));
                // A column named DateTime. In SurveyRow the property of the same name hides the
                // System.DateTime type, which is why the date properties there spell the type out
                // in full.
                Columns.Add(new DataColumn("DateTime", typeof(System.DateTime)));
                Columns.Add(new DataColumn("DocumentStatus", typeof(string)));
                Columns.Add(new DataColumn("SeaLevelCorrectionFactor", typeof(double)));
                Columns.Add(new DataColumn("ScaleFactor", typeof(double)));
                Columns.Add(new DataColumn("Purpose", typeof(string)));
                // Pressure and Temperature are bare doubles; this table records no unit for them.
                Columns.Add(new DataColumn("Pressure", typeof(double)));
                Columns.Add(new DataColumn("Jurisdiction", typeof(string)));
                Columns.Add(new DataColumn("HorizontalAccuracy", typeof(string)));
                Columns.Add(new DataColumn("HeadOfPower", typeof(string)));
                // EndTime and StartTime are separate columns, and nothing here checks that one
                // comes before the other.
                Columns.Add(new DataColumn("EndTime", typeof(System.DateTime)));
                Columns.Add(new DataColumn("VerticalAccuracy", typeof(string)));
                Columns.Add(new DataColumn("Type", typeof(string)));
                Columns.Add(new DataColumn("Temperature", typeof(double)));
                Columns.Add(new DataColumn("SuveyorFirm", typeof(string)));
                Columns.Add(new DataColumn("SurveyorRegistration", typeof(string)));
                Columns.Add(new DataColumn("SurveyorReference", typeof(string)));
                Columns.Add(new DataColumn("Surveyor", typeof(string)));
                Columns.Add(new DataColumn("SurveyStatus", typeof(string)));
                Columns.Add(new DataColumn("SurveyPurpose", typeof(string)));
                Columns.Add(new DataColumn("SurveyFormat", typeof(string)));
                Columns.Add(new DataColumn("SubmissionDate", typeof(System.DateTime)));
                // State is free text here, as in Project, PointGroup and SurveyPoint; this file
                // defines no allowed values for it.
                Columns.Add(new DataColumn("State", typeof(string)));
                Columns.Add(new DataColumn("StartTime", typeof(System.DateTime)));
                // The last column, at index 34. Like Project's column of the same name, it holds
                // any object unconverted.
                Columns.Add(new DataColumn("ExtendedProperties", typeof(object)));
            }

            /// <summary>
            /// Column accessors for Survey, each found by name on every call. Passing one to
            /// DataRow.IsNull tests a cell before using the throwing getters.
            /// </summary>
            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn DescriptionColumn { get { return Columns["Description"]; } }
            public DataColumn ClassColumn { get { return Columns["Class"]; } }
            public DataColumn ApplySeaLevelCorrectionColumn { get { return Columns["ApplySeaLevelCorrection"]; } }
            public DataColumn ApplyAtmosphericCorrectionColumn { get { return Columns["ApplyAtmosphericCorrection"]; } }
            public DataColumn CommunityTitleSchemeNameColumn { get { return Columns["CommunityTitleSchemeName"]; } }
            public DataColumn CommunityTitleSchemeNoColumn { get { return Columns["CommunityTitleSchemeNo"]; } }
            public DataColumn CombinedFactorColumn { get { return Columns["CombinedFactor"]; } }
            public DataColumn CountyColumn { get { return Columns["County"]; } }
            public DataColumn DateTimeColumn { get { return Columns["DateTime"]; } }
            public DataColumn DocumentStatusColumn { get { return Columns["DocumentStatus"]; } }
            public DataColumn SeaLevelCorrectionFactorColumn { get { return Columns["SeaLevelCorrectionFactor"]; } }
            public DataColumn ScaleFactorColumn { get { return Columns["ScaleFactor"]; } }
            public DataColumn PurposeColumn { get { return Columns["Purpose"]; } }
            public DataColumn PressureColumn { get { return Columns["Pressure"]; } }
            public DataColumn JurisdictionColumn { get { return Columns["Jurisdiction"]; } }
            public DataColumn HorizontalAccuracyColumn { get { return Columns["HorizontalAccuracy"]; } }
            public DataColumn HeadOfPowerColumn { get { return Columns["HeadOfPower"]; } }
            public DataColumn EndTimeColumn { get { return Columns["EndTime"]; } }
            public DataColumn VerticalAccuracyColumn { get { return Columns["VerticalAccuracy"]; } }
            public DataColumn TypeColumn { get { return Columns["Type"]; } }
            public DataColumn TemperatureColumn { get { return Columns["Temperature"]; } }
            public DataColumn SuveyorFirmColumn { get { return Columns["SuveyorFirm"]; } }
            public DataColumn SurveyorRegistrationColumn { get { return Columns["SurveyorRegistration"]; } }
            public DataColumn SurveyorReferenceColumn { get { return Columns["SurveyorReference"]; } }
            public DataColumn SurveyorColumn { get { return Columns["Surveyor"]; } }
            public DataColumn SurveyStatusColumn { get { return Columns["SurveyStatus"]; } }
            public DataColumn SurveyPurposeColumn { get { return Columns["SurveyPurpose"]; } }
            public DataColumn SurveyFormatColumn { get { return Columns["SurveyFormat"]; } }
            public DataColumn SubmissionDateColumn { get { return Columns["SubmissionDate"]; } }
            public DataColumn StateColumn { get { return Columns["State"]; } }
            public DataColumn StartTimeColumn { get { return Columns["StartTime"]; } }
            public DataColumn ExtendedPropertiesColumn { get { return Columns["ExtendedProperties"]; } }

            /// <summary>
            /// Casts the untyped NewRow result. The row stays detached until it is added to
            /// Survey.Rows.
            /// </summary>
            public SurveyRow NewSurveyRow() { return (SurveyRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new SurveyRow(builder); }
            protected override Type GetRowType() { return typeof(SurveyRow); }
            /// <summary>
            /// Gives Clone and Copy a SurveyDataTable rather than a plain DataTable.
            /// </summary>
            protected override DataTable CreateInstance() { return new SurveyDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // Relays the change to typed subscribers after the untyped RowChanged has run; the
                // cast cannot fail because this table builds only SurveyRow.
                SurveyRowChanged?.Invoke(this, new SurveyRowChangeEvent((SurveyRow)e.Row, e.Action));
            }
            public event SurveyRowChangeEventHandler SurveyRowChanged;
        }

        public partial class SurveyRow : DataRow
        {
            internal SurveyRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            /// <summary>
            /// Throws on a survey that has not been linked yet; reading row["ProjectId"] instead
            /// returns DBNull.Value without throwing.
            /// </summary>
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public string Name { get { return (string)Typed(this, "Name"); } set { this["Name"] = value; } }
            public string Description { get { return (string)Typed(this, "Description"); } set { this["Description"] = value; } }
            public string Class { get { return (string)Typed(this, "Class"); } set { this["Class"] = value; } }
            public bool ApplySeaLevelCorrection { get { return (bool)Typed(this, "ApplySeaLevelCorrection"); } set { this["ApplySeaLevelCorrection"] = value; } }
            public bool ApplyAtmosphericCorrection { get { return (bool)Typed(this, "ApplyAtmosphericCorrection"); } set { this["ApplyAtmosphericCorrection"] = value; } }
            public string CommunityTitleSchemeName { get { return (string)Typed(this, "CommunityTitleSchemeName"); } set { this["CommunityTitleSchemeName"] = value; } }
            public int CommunityTitleSchemeNo { get { return (int)Typed(this, "CommunityTitleSchemeNo"); } set { this["CommunityTitleSchemeNo"] = value; } }
            public double CombinedFactor { get { return (double)Typed(this, "CombinedFactor"); } set { this["CombinedFactor"] = value; } }
            public string County { get { return (string)Typed(this, "County"); } set { this["County"] = value; } }
            /// <summary>
            /// Inside SurveyRow, this property hides the DateTime type, so its own type must be
            /// written System.DateTime, and so must the type in any code added to this class.
            /// </summary>
            public System.DateTime DateTime { get { return (System.DateTime)Typed(this, "DateTime"); } set { this["DateTime"] = value; } }
            public string DocumentStatus { get { return (string)Typed(this, "DocumentStatus"); } set { this["DocumentStatus"] = value; } }
            public double SeaLevelCorrectionFactor { get { return (double)Typed(this, "SeaLevelCorrectionFactor"); } set { this["SeaLevelCorrectionFactor"] = value; } }
            public double ScaleFactor { get { return (double)Typed(this, "ScaleFactor"); } set { this["ScaleFactor"] = value; } }
            public string Purpose { get { return (string)Typed(this, "Purpose"); } set { this["Purpose"] = value; } }
            public double Pressure { get { return (double)Typed(this, "Pressure"); } set { this["Pressure"] = value; } }
            public string Jurisdiction { get { return (string)Typed(this, "Jurisdiction"); } set { this["Jurisdiction"] = value; } }
            public string HorizontalAccuracy { get { return (string)Typed(this, "HorizontalAccuracy"); } set { this["HorizontalAccuracy"] = value; } }
            public string HeadOfPower { get { return (string)Typed(this, "HeadOfPower"); } set { this["HeadOfPower"] = value; } }
            public System.DateTime EndTime { get { return (System.DateTime)Typed(this, "EndTime"); } set { this["EndTime"] = value; } }
            public string VerticalAccuracy { get { return (string)Typed(this, "VerticalAccuracy"); } set { this["VerticalAccuracy"] = value; } }
            /// <summary>
            /// A property named Type hides System.Type inside SurveyRow, so code added to this
            /// class must write System.Type to reach the reflection type.
            /// </summary>
            public string Type { get { return (string)Typed(this, "Type"); } set { this["Type"] = value; } }
            public double Temperature { get { return (double)Typed(this, "Temperature"); } set { this["Temperature"] = value; } }
            /// <summary>
            /// The string passed to Typed and the indexer must match the constructor's column name
            /// exactly, or every access throws ArgumentException.
            /// </summary>
            public string SuveyorFirm { get { return (string)Typed(this, "SuveyorFirm"); } set { this["SuveyorFirm"] = value; } }
            public string SurveyorRegistration { get { return (string)Typed(this, "SurveyorRegistration"); } set { this["SurveyorRegistration"] = value; } }
            public string SurveyorReference { get { return (string)Typed(this, "SurveyorReference"); } set { this["SurveyorReference"] = value; } }
            public string Surveyor { get { return (string)Typed(this, "Surveyor"); } set { this["Surveyor"] = value; } }
            public string SurveyStatus { get { return (string)Typed(this, "SurveyStatus"); } set { this["SurveyStatus"] = value; } }
            public string SurveyPurpose { get { return (string)Typed(this, "SurveyPurpose"); } set { this["SurveyPurpose"] = value; } }
            public string SurveyFormat { get { return (string)Typed(this, "SurveyFormat"); } set { this["SurveyFormat"] = value; } }
            public System.DateTime SubmissionDate { get { return (System.DateTime)Typed(this, "SubmissionDate"); } set { this["SubmissionDate"] = value; } }
            public string State { get { return (string)Typed(this, "State"); } set { this["State"] = value; } }
            public System.DateTime StartTime { get { return (System.DateTime)Typed(this, "StartTime"); } set { this["StartTime"] = value; } }
            /// <summary>
            /// Returns the raw cell and never throws on DBNull, unlike every other Survey property.
            /// </summary>
            public object ExtendedProperties { get { return this["ExtendedProperties"]; } set { this["ExtendedProperties"] = value; } }
        }

        /// <summary>
        /// Argument object for SurveyRowChanged, holding the typed row and the action.
        /// </summary>
        public class SurveyRowChangeEvent : EventArgs
        {
            public SurveyRowChangeEvent(SurveyRow row, DataRowAction action) { Row = row; Action = action; }
            public SurveyRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class PointGroupDataTable : DataTable
        {
            /// <summary>
            /// Eleven columns. A group carries both ProjectId and SurveyId, and nothing checks that
            /// the survey it names belongs to the project it names.
            /// </summary>
            public PointGroupDataTable() : base()
            {
                TableName = "PointGroup";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("SurveyId", typeof(long)));
                Columns.Add(new DataColumn("Name", typeof(string)));
                Columns.Add(new DataColumn("Description", typeof(string)));
                Columns.Add(new DataColumn("State", typeof(string)));
                // Code and DTMAttribute are free text, with the same names and types as the
                // SurveyPoint columns, but no code here compares or copies them between the two
                // tables.
                Columns.Add(new DataColumn("Code", typeof(string)));
                Columns.Add(new DataColumn("DTMAttribute", typeof(string)));
                // Declared short, as in SurveyPoint. The getter unboxes to short, so any value
                // written through the indexer is converted to Int16 and must lie between -32768
                // and 32767.
                Columns.Add(new DataColumn("ZoneNumber", typeof(short)));
                // DefaultValue applies only when the row is created. Assigning DBNull.Value later
                // makes the Visible getter throw again.
                Columns.Add(new DataColumn("Visible", typeof(bool)) { DefaultValue = true });
                Columns.Add(new DataColumn("ExtendedProperties", typeof(object)));
            }

            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn SurveyIdColumn { get { return Columns["SurveyId"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn DescriptionColumn { get { return Columns["Description"]; } }
            public DataColumn StateColumn { get { return Columns["State"]; } }
            public DataColumn CodeColumn { get { return Columns["Code"]; } }
            public DataColumn DTMAttributeColumn { get { return Columns["DTMAttribute"]; } }
            public DataColumn ZoneNumberColumn { get { return Columns["ZoneNumber"]; } }
            /// <summary>
            /// Useful with Select or a DataView filter to find hidden groups, since Visible is a
            /// real bool column rather than a computed one.
            /// </summary>
            public DataColumn VisibleColumn { get { return Columns["Visible"]; } }
            public DataColumn ExtendedPropertiesColumn { get { return Columns["ExtendedProperties"]; } }

            /// <summary>
            /// Casts the untyped NewRow result. Because of the Visible default, the new group
            /// starts with one non-null cell besides its id.
            /// </summary>
            public PointGroupRow NewPointGroupRow() { return (PointGroupRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new PointGroupRow(builder); }
            protected override Type GetRowType() { return typeof(PointGroupRow); }
            protected override DataTable CreateInstance() { return new PointGroupDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The untyped RowChanged runs first, then PointGroupRowChanged fires with the cast
                // row and the same action.
                PointGroupRowChanged?.Invoke(this, new PointGroupRowChangeEvent((PointGroupRow)e.Row, e.Action));
            }
            public event PointGroupRowChangeEventHandler PointGroupRowChanged;
        }

        public partial class PointGroupRow : DataRow
        {
            internal PointGroupRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public long SurveyId { get { return (long)Typed(this, "SurveyId"); } set { this["SurveyId"] = value; } }
            public string Name { get { return (string)Typed(this, "Name"); } set { this["Name"] = value; } }
            public string Description { get { return (string)Typed(this, "Description"); } set { this["Description"] = value; } }
            public string State { get { return (string)Typed(this, "State"); } set { this["State"] = value; } }
            public string Code { get { return (string)Typed(this, "Code"); } set { this["Code"] = value; } }
            public string DTMAttribute { get { return (string)Typed(this, "DTMAttribute"); } set { this["DTMAttribute"] = value; } }
            /// <summary>
            /// Unboxes to short. A value stored in this column through the indexer has already been
            /// converted by the column, so the cast holds.
            /// </summary>
            public short ZoneNumber { get { return (short)Typed(this, "ZoneNumber"); } set { this["ZoneNumber"] = value; } }
            /// <summary>
            /// Goes through Typed like the other getters. Only the column default keeps it from
            /// throwing on a new group.
            /// </summary>
            public bool Visible { get { return (bool)Typed(this, "Visible"); } set { this["Visible"] = value; } }
            /// <summary>
            /// Raw access with no DBNull check; PointGroup is the third and last table with this
            /// column.
            /// </summary>
            public object ExtendedProperties { get { return this["ExtendedProperties"]; } set { this["ExtendedProperties"] = value; } }
        }

        /// <summary>
        /// Argument object for PointGroupRowChanged, holding the typed row and the action.
        /// </summary>
        public class PointGroupRowChangeEvent : EventArgs
        {
            public PointGroupRowChangeEvent(PointGroupRow row, DataRowAction action) { Row = row; Action = action; }
            public PointGroupRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class PointGroupListDataTable : DataTable
        {
            /// <summary>
            /// A three-column link table: PointId at index 0, GroupId at index 1 and ObjectId last
            /// at index 2. In every other table ObjectId is index 0, so positional code such as
            /// ItemArray reads must allow for this order.
            /// </summary>
            public PointGroupListDataTable() : base()
            {
                TableName = "PointGroupList";
                // PointId and GroupId have no default and no uniqueness constraint, so the same
                // pair can be added twice and both rows stay.
                Columns.Add(new DataColumn("PointId", typeof(long)));
                Columns.Add(new DataColumn("GroupId", typeof(long)));
                // The auto-numbered id is still created here, but the table has no ObjectIdColumn
                // accessor and PointGroupListRow has no ObjectId property. Read it as
                // row["ObjectId"].
                Columns.Add(NewObjectIdColumn());
            }

            /// <summary>
            /// These two are the only column accessors on this table.
            /// </summary>
            public DataColumn PointIdColumn { get { return Columns["PointId"]; } }
            public DataColumn GroupIdColumn { get { return Columns["GroupId"]; } }

            /// <summary>
            /// A new link row has DBNull in both link columns until the caller fills them in.
            /// </summary>
            public PointGroupListRow NewPointGroupListRow() { return (PointGroupListRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new PointGroupListRow(builder); }
            protected override Type GetRowType() { return typeof(PointGroupListRow); }
            protected override DataTable CreateInstance() { return new PointGroupListDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // Relays Add, Change and similar actions on link rows. A Delete call does not
                // arrive here, because the base class reports it through RowDeleting and
                // RowDeleted.
                PointGroupListRowChanged?.Invoke(this, new PointGroupListRowChangeEvent((PointGroupListRow)e.Row, e.Action));
            }
            public event PointGroupListRowChangeEventHandler PointGroupListRowChanged;
        }

        public partial class PointGroupListRow : DataRow
        {
            internal PointGroupListRow(DataRowBuilder rb) : base(rb) { }
            /// <summary>
            /// PointId and GroupId are the only typed members, and both throw on DBNull, so a
            /// half-filled link row cannot be read through them.
            /// </summary>
            public long PointId { get { return (long)Typed(this, "PointId"); } set { this["PointId"] = value; } }
            public long GroupId { get { return (long)Typed(this, "GroupId"); } set { this["GroupId"] = value; } }
        }

        /// <summary>
        /// Argument object for PointGroupListRowChanged, holding the typed row and the action.
        /// </summary>
        public class PointGroupListRowChangeEvent : EventArgs
        {
            public PointGroupListRowChangeEvent(PointGroupListRow row, DataRowAction action) { Row = row; Action = action; }
            public PointGroupListRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class SurveyPointDataTable : DataTable
        {
            /// <summary>
            /// Twenty-eight columns. X, Y and Z sit at indexes 7 to 9, while Latitude and Longitude
            /// at 10 and 11 are separate values that nothing here keeps in step with them.
            /// </summary>
            public SurveyPointDataTable() : base()
            {
                TableName = "SurveyPoint";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("SurveyId", typeof(long)));
                Columns.Add(new DataColumn("Name", typeof(string)));
                Columns.Add(new DataColumn("Description", typeof(string)));
                // Code and State are free text with no default.
                Columns.Add(new DataColumn("Code", typeof(string)));
                Columns.Add(new DataColumn("State", typeof(string)));
                // X, Y and Z are three separate doubles with no default, so a point with only X
                // and Y set throws on reading Z. On a row already in the table, setting them one
                // by one outside BeginEdit and EndEdit raises SurveyPointRowChanged once per
                // assignment, three times in all.
                Columns.Add(new DataColumn("X", typeof(double)));
                Columns.Add(new DataColumn("Y", typeof(double)));
                Columns.Add(new DataColumn("Z", typeof(double)));
                Columns.Add(new DataColumn("Latitude", typeof(double)));
                Columns.Add(new DataColumn("Longitude", typeof(double)));
                // A short column like PointGroup's ZoneNumber, limited to the Int16 range.
                Columns.Add(new DataColumn("ZoneNumber", typeof(short)));
                Columns.Add(new DataColumn("TimeStamp", typeof(System.DateTime)));
                // TimeStamp and DeterminedTimeStamp are independent DateTime columns; neither is
                // set from the other.
                Columns.Add(new DataColumn("DeterminedTimeStamp", typeof(System.DateTime)));
                Columns.Add(new DataColumn("SurveyVerticalOrder", typeof(string)));
                Columns.Add(new DataColumn("SurveyHorizontalOrder", typeof(string)));
                Columns.Add(new DataColumn("SurveyOrder", typeof(string)));
                Columns.Add(new DataColumn("SurveyPointType", typeof(string)));
                Columns.Add(new DataColumn("RoleType", typeof(string)));
                Columns.Add(new DataColumn("DTMAttribute", typeof(string)));
                // Text rather than long, so it can hold an identifier in any format. No code in
                // this file compares it with ObjectId.
                Columns.Add(new DataColumn("OriginalObjectId", typeof(string)));
                // The uncertainty and standard-error columns are stored as given; no value here is
                // computed from another.
                Columns.Add(new DataColumn("PositionalUncertainity", typeof(double)));
                Columns.Add(new DataColumn("LocalUncertainity", typeof(double)));
                Columns.Add(new DataColumn("NorthingStdError", typeof(double)));
                Columns.Add(new DataColumn("EastingStdError", typeof(double)));
                Columns.Add(new DataColumn("ElevationStdError", typeof(double)));
                // Because of this DefaultValue, a row made through NewSurveyPointRow starts with
                // FullyLoaded true. Code that builds a partial point must set it to false itself.
                Columns.Add(new DataColumn("FullyLoaded", typeof(bool)) { DefaultValue = true });
            }

            /// <summary>
            /// Accessors return the DataColumn itself. With IsNull they let code check X, Y or Z
            /// before calling the throwing getters.
            /// </summary>
            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn SurveyIdColumn { get { return Columns["SurveyId"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn DescriptionColumn { get { return Columns["Description"]; } }
            public DataColumn CodeColumn { get { return Columns["Code"]; } }
            public DataColumn StateColumn { get { return Columns["State"]; } }
            public DataColumn XColumn { get { return Columns["X"]; } }
            public DataColumn YColumn { get { return Columns["Y"]; } }
            public DataColumn ZColumn { get { return Columns["Z"]; } }
            public DataColumn LatitudeColumn { get { return Columns["Latitude"]; } }
            public DataColumn LongitudeColumn { get { return Columns["Longitude"]; } }
            public DataColumn ZoneNumberColumn { get { return Columns["ZoneNumber"]; } }
            public DataColumn TimeStampColumn { get { return Columns["TimeStamp"]; } }
            public DataColumn DeterminedTimeStampColumn { get { return Columns["DeterminedTimeStamp"]; } }
            public DataColumn SurveyVerticalOrderColumn { get { return Columns["SurveyVerticalOrder"]; } }
            public DataColumn SurveyHorizontalOrderColumn { get { return Columns["SurveyHorizontalOrder"]; } }
            public DataColumn SurveyOrderColumn { get { return Columns["SurveyOrder"]; } }
            public DataColumn SurveyPointTypeColumn { get { return Columns["SurveyPointType"]; } }
            public DataColumn RoleTypeColumn { get { return Columns["RoleType"]; } }
            public DataColumn DTMAttributeColumn { get { return Columns["DTMAttribute"]; } }
            public DataColumn OriginalObjectIdColumn { get { return Columns["OriginalObjectId"]; } }
            public DataColumn PositionalUncertainityColumn { get { return Columns["PositionalUncertainity"]; } }
            public DataColumn LocalUncertainityColumn { get { return Columns["LocalUncertainity"]; } }
            public DataColumn NorthingStdErrorColumn { get { return Columns["NorthingStdError"]; } }
            public DataColumn EastingStdErrorColumn { get { return Columns["EastingStdError"]; } }
            public DataColumn ElevationStdErrorColumn { get { return Columns["ElevationStdError"]; } }
            public DataColumn FullyLoadedColumn { get { return Columns["FullyLoaded"]; } }

            /// <summary>
            /// The new point is detached, with FullyLoaded true and no coordinates, until the
            /// caller fills it in and adds it to Rows.
            /// </summary>
            public SurveyPointRow NewSurveyPointRow() { return (SurveyPointRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new SurveyPointRow(builder); }
            protected override Type GetRowType() { return typeof(SurveyPointRow); }
            protected override DataTable CreateInstance() { return new SurveyPointDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The untyped RowChanged runs first, then SurveyPointRowChanged fires with the
                // cast row and the same action.
                SurveyPointRowChanged?.Invoke(this, new SurveyPointRowChangeEvent((SurveyPointRow)e.Row, e.Action));
            }
            public event SurveyPointRowChangeEventHandler SurveyPointRowChanged;
        }

        public partial class SurveyPointRow : DataRow
        {
            internal SurveyPointRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public long SurveyId { get { return (long)Typed(this, "SurveyId"); } set { this["SurveyId"] = value; } }
            public string Name { get { return (string)Typed(this, "Name"); } set { this["Name"] = value; } }
            public string Description { get { return (string)Typed(this, "Description"); } set { this["Description"] = value; } }
            public string Code { get { return (string)Typed(this, "Code"); } set { this["Code"] = value; } }
            public string State { get { return (string)Typed(this, "State"); } set { this["State"] = value; } }
            /// <summary>
            /// Each coordinate getter unboxes to double and throws on DBNull, so partial geometry
            /// shows up at the first read of a missing axis.
            /// </summary>
            public double X { get { return (double)Typed(this, "X"); } set { this["X"] = value; } }
            public double Y { get { return (double)Typed(this, "Y"); } set { this["Y"] = value; } }
            public double Z { get { return (double)Typed(this, "Z"); } set { this["Z"] = value; } }
            public double Latitude { get { return (double)Typed(this, "Latitude"); } set { this["Latitude"] = value; } }
            public double Longitude { get { return (double)Typed(this, "Longitude"); } set { this["Longitude"] = value; } }
            /// <summary>
            /// Unboxes to short; the column has already converted any stored value to Int16.
            /// </summary>
            public short ZoneNumber { get { return (short)Typed(this, "ZoneNumber"); } set { this["ZoneNumber"] = value; } }
            public System.DateTime TimeStamp { get { return (System.DateTime)Typed(this, "TimeStamp"); } set { this["TimeStamp"] = value; } }
            public System.DateTime DeterminedTimeStamp { get { return (System.DateTime)Typed(this, "DeterminedTimeStamp"); } set { this["DeterminedTimeStamp"] = value; } }
            public string SurveyVerticalOrder { get { return (string)Typed(this, "SurveyVerticalOrder"); } set { this["SurveyVerticalOrder"] = value; } }
            public string SurveyHorizontalOrder { get { return (string)Typed(this, "SurveyHorizontalOrder"); } set { this["SurveyHorizontalOrder"] = value; } }
            public string SurveyOrder { get { return (string)Typed(this, "SurveyOrder"); } set { this["SurveyOrder"] = value; } }
            public string SurveyPointType { get { return (string)Typed(this, "SurveyPointType"); } set { this["SurveyPointType"] = value; } }
            public string RoleType { get { return (string)Typed(this, "RoleType"); } set { this["RoleType"] = value; } }
            public string DTMAttribute { get { return (string)Typed(this, "DTMAttribute"); } set { this["DTMAttribute"] = value; } }
            public string OriginalObjectId { get { return (string)Typed(this, "OriginalObjectId"); } set { this["OriginalObjectId"] = value; } }
            public double PositionalUncertainity { get { return (double)Typed(this, "PositionalUncertainity"); } set { this["PositionalUncertainity"] = value; } }
            public double LocalUncertainity { get { return (double)Typed(this, "LocalUncertainity"); } set { this["LocalUncertainity"] = value; } }
            public double NorthingStdError { get { return (double)Typed(this, "NorthingStdError"); } set { this["NorthingStdError"] = value; } }
            public double EastingStdError { get { return (double)Typed(this, "EastingStdError"); } set { this["EastingStdError"] = value; } }
            public double ElevationStdError { get { return (double)Typed(this, "ElevationStdError"); } set { this["ElevationStdError"] = value; } }
            /// <summary>
            /// Reads through Typed, so it throws only if DBNull was written over the default.
            /// </summary>
            public bool FullyLoaded { get { return (bool)Typed(this, "FullyLoaded"); } set { this["FullyLoaded"] = value; } }
        }

        /// <summary>
        /// Argument object for SurveyPointRowChanged, holding the typed row and the action.
        /// </summary>
        public class SurveyPointRowChangeEvent : EventArgs
        {
            public SurveyPointRowChangeEvent(SurveyPointRow row, DataRowAction action) { Row = row; Action = action; }
            public SurveyPointRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class ApplicationDataTable : DataTable
        {
            /// <summary>
            /// Eight columns, with no SurveyId and no ExtendedProperties, so an application row
            /// relates only to a project value.
            /// </summary>
            public ApplicationDataTable() : base()
            {
                TableName = "Application";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("Name", typeof(string)));
                Columns.Add(new DataColumn("Description", typeof(string)));
                Columns.Add(new DataColumn("Manufacturer", typeof(string)));
                // Stored as plain text; no format is checked.
                Columns.Add(new DataColumn("ManufacturerUrl", typeof(string)));
                Columns.Add(new DataColumn("VersionInfo", typeof(string)));
                // TimeStamp has no default, so it stays DBNull until the caller sets it.
                Columns.Add(new DataColumn("TimeStamp", typeof(System.DateTime)));
            }

            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn DescriptionColumn { get { return Columns["Description"]; } }
            public DataColumn ManufacturerColumn { get { return Columns["Manufacturer"]; } }
            public DataColumn ManufacturerUrlColumn { get { return Columns["ManufacturerUrl"]; } }
            public DataColumn VersionInfoColumn { get { return Columns["VersionInfo"]; } }
            public DataColumn TimeStampColumn { get { return Columns["TimeStamp"]; } }

            public ApplicationRow NewApplicationRow() { return (ApplicationRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ApplicationRow(builder); }
            protected override Type GetRowType() { return typeof(ApplicationRow); }
            protected override DataTable CreateInstance() { return new ApplicationDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The untyped RowChanged runs first, then this event fires with a handler of the
                // delegate type declared at the top of SurveyDB.
                ApplicationRowChanged?.Invoke(this, new ApplicationRowChangeEvent((ApplicationRow)e.Row, e.Action));
            }
            public event ApplicationRowChangeEventHandler ApplicationRowChanged;
        }

        public partial class ApplicationRow : DataRow
        {
            internal ApplicationRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public string Name { get { return (string)Typed(this, "Name"); } set { this["Name"] = value; } }
            public string Description { get { return (string)Typed(this, "Description"); } set { this["Description"] = value; } }
            public string Manufacturer { get { return (string)Typed(this, "Manufacturer"); } set { this["Manufacturer"] = value; } }
            /// <summary>
            /// Returns whatever text was stored; nothing here parses it.
            /// </summary>
            public string ManufacturerUrl { get { return (string)Typed(this, "ManufacturerUrl"); } set { this["ManufacturerUrl"] = value; } }
            public string VersionInfo { get { return (string)Typed(this, "VersionInfo"); } set { this["VersionInfo"] = value; } }
            public System.DateTime TimeStamp { get { return (System.DateTime)Typed(this, "TimeStamp"); } set { this["TimeStamp"] = value; } }
        }

        /// <summary>
        /// Argument object for ApplicationRowChanged, holding the typed row and the action.
        /// </summary>
        public class ApplicationRowChangeEvent : EventArgs
        {
            public ApplicationRowChangeEvent(ApplicationRow row, DataRowAction action) { Row = row; Action = action; }
            public ApplicationRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class CoordinateSystemDataTable : DataTable
        {
            /// <summary>
            /// Twenty-one columns. All are text except the three long id columns and RotationAngle,
            /// the only double.
            /// </summary>
            public CoordinateSystemDataTable() : base()
            {
                TableName = "CoordinateSystem";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("SurveyId", typeof(long)));
                Columns.Add(new DataColumn("Name", typeof(string)));
                Columns.Add(new DataColumn("Description", typeof(string)));
                Columns.Add(new DataColumn("Datum", typeof(string)));
                // A string column, and the typed setter takes a string, so a numeric code must be
                // turned into text before it is stored, and comparisons against it are string
                // comparisons.
                Columns.Add(new DataColumn("EpsgCode", typeof(string)));
                // Stored as text; nothing here checks that the value parses as a definition.
                Columns.Add(new DataColumn("OgcWktCode", typeof(string)));
                Columns.Add(new DataColumn("EllipsoidName", typeof(string)));
                Columns.Add(new DataColumn("FileLocation", typeof(string)));
                Columns.Add(new DataColumn("HorizontalDatum", typeof(string)));
                Columns.Add(new DataColumn("VerticalDatum", typeof(string)));
                // Eight coordinate system name columns follow, one per kind, all optional text.
                // Nothing here requires exactly one of them to be set.
                Columns.Add(new DataColumn("HorizontalCoordSysName", typeof(string)));
                Columns.Add(new DataColumn("VerticalCoordSysName", typeof(string)));
                Columns.Add(new DataColumn("ProjectedCoordSysName", typeof(string)));
                Columns.Add(new DataColumn("GeographicCoordSysName", typeof(string)));
                Columns.Add(new DataColumn("GeocentricCoordSysName", typeof(string)));
                Columns.Add(new DataColumn("LocalCoordSysName", typeof(string)));
                Columns.Add(new DataColumn("FittedCoordSysName", typeof(string)));
                Columns.Add(new DataColumn("CompoundCoordSysName", typeof(string)));
                // The only numeric column of a coordinate system. This table records no unit for
                // it, and no code ties it to the Units table.
                Columns.Add(new DataColumn("RotationAngle", typeof(double)));
            }

            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn SurveyIdColumn { get { return Columns["SurveyId"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn DescriptionColumn { get { return Columns["Description"]; } }
            public DataColumn DatumColumn { get { return Columns["Datum"]; } }
            public DataColumn EpsgCodeColumn { get { return Columns["EpsgCode"]; } }
            public DataColumn OgcWktCodeColumn { get { return Columns["OgcWktCode"]; } }
            public DataColumn EllipsoidNameColumn { get { return Columns["EllipsoidName"]; } }
            public DataColumn FileLocationColumn { get { return Columns["FileLocation"]; } }
            public DataColumn HorizontalDatumColumn { get { return Columns["HorizontalDatum"]; } }
            public DataColumn VerticalDatumColumn { get { return Columns["VerticalDatum"]; } }
            public DataColumn HorizontalCoordSysNameColumn { get { return Columns["HorizontalCoordSysName"]; } }
            public DataColumn VerticalCoordSysNameColumn { get { return Columns["VerticalCoordSysName"]; } }
            public DataColumn ProjectedCoordSysNameColumn { get { return Columns["ProjectedCoordSysName"]; } }
            public DataColumn GeographicCoordSysNameColumn { get { return Columns["GeographicCoordSysName"]; } }
            public DataColumn GeocentricCoordSysNameColumn { get { return Columns["GeocentricCoordSysName"]; } }
            public DataColumn LocalCoordSysNameColumn { get { return Columns["LocalCoordSysName"]; } }
            public DataColumn FittedCoordSysNameColumn { get { return Columns["FittedCoordSysName"]; } }
            public DataColumn CompoundCoordSysNameColumn { get { return Columns["CompoundCoordSysName"]; } }
            public DataColumn RotationAngleColumn { get { return Columns["RotationAngle"]; } }

            public CoordinateSystemRow NewCoordinateSystemRow() { return (CoordinateSystemRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new CoordinateSystemRow(builder); }
            protected override Type GetRowType() { return typeof(CoordinateSystemRow); }
            protected override DataTable CreateInstance() { return new CoordinateSystemDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The untyped RowChanged runs first, then this event fires with a handler of the
                // delegate type declared at the top of SurveyDB.
                CoordinateSystemRowChanged?.Invoke(this, new CoordinateSystemRowChangeEvent((CoordinateSystemRow)e.Row, e.Action));
            }
            public event CoordinateSystemRowChangeEventHandler CoordinateSystemRowChanged;
        }

        public partial class CoordinateSystemRow : DataRow
        {
            internal CoordinateSystemRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public long SurveyId { get { return (long)Typed(this, "SurveyId"); } set { this["SurveyId"] = value; } }
            public string Name { get { return (string)Typed(this, "Name"); } set { this["Name"] = value; } }
            public string Description { get { return (string)Typed(this, "Description"); } set { this["Description"] = value; } }
            public string Datum { get { return (string)Typed(this, "Datum"); } set { this["Datum"] = value; } }
            public string EpsgCode { get { return (string)Typed(this, "EpsgCode"); } set { this["EpsgCode"] = value; } }
            public string OgcWktCode { get { return (string)Typed(this, "OgcWktCode"); } set { this["OgcWktCode"] = value; } }
            public string EllipsoidName { get { return (string)Typed(this, "EllipsoidName"); } set { this["EllipsoidName"] = value; } }
            public string FileLocation { get { return (string)Typed(this, "FileLocation"); } set { this["FileLocation"] = value; } }
            public string HorizontalDatum { get { return (string)Typed(this, "HorizontalDatum"); } set { this["HorizontalDatum"] = value; } }
            public string VerticalDatum { get { return (string)Typed(this, "VerticalDatum"); } set { this["VerticalDatum"] = value; } }
            public string HorizontalCoordSysName { get { return (string)Typed(this, "HorizontalCoordSysName"); } set { this["HorizontalCoordSysName"] = value; } }
            public string VerticalCoordSysName { get { return (string)Typed(this, "VerticalCoordSysName"); } set { this["VerticalCoordSysName"] = value; } }
            public string ProjectedCoordSysName { get { return (string)Typed(this, "ProjectedCoordSysName"); } set { this["ProjectedCoordSysName"] = value; } }
            public string GeographicCoordSysName { get { return (string)Typed(this, "GeographicCoordSysName"); } set { this["GeographicCoordSysName"] = value; } }
            public string GeocentricCoordSysName { get { return (string)Typed(this, "GeocentricCoordSysName"); } set { this["GeocentricCoordSysName"] = value; } }
            public string LocalCoordSysName { get { return (string)Typed(this, "LocalCoordSysName"); } set { this["LocalCoordSysName"] = value; } }
            public string FittedCoordSysName { get { return (string)Typed(this, "FittedCoordSysName"); } set { this["FittedCoordSysName"] = value; } }
            public string CompoundCoordSysName { get { return (string)Typed(this, "CompoundCoordSysName"); } set { this["CompoundCoordSysName"] = value; } }
            /// <summary>
            /// Unboxes to double and throws on DBNull, like every other value getter.
            /// </summary>
            public double RotationAngle { get { return (double)Typed(this, "RotationAngle"); } set { this["RotationAngle"] = value; } }
        }

        /// <summary>
        /// Argument object for CoordinateSystemRowChanged, holding the typed row and the action.
        /// </summary>
        public class CoordinateSystemRowChangeEvent : EventArgs
        {
            public CoordinateSystemRowChangeEvent(CoordinateSystemRow row, DataRowAction action) { Row = row; Action = action; }
            public CoordinateSystemRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class FieldNoteDataTable : DataTable
        {
            /// <summary>
            /// Four columns: the auto id, the two link ids and the note text.
            /// </summary>
            public FieldNoteDataTable() : base()
            {
                TableName = "FieldNote";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("SurveyId", typeof(long)));
                // A single string column with no MaxLength set, so the default of -1 applies and
                // text of any length is accepted.
                Columns.Add(new DataColumn("Note", typeof(string)));
            }

            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn SurveyIdColumn { get { return Columns["SurveyId"]; } }
            public DataColumn NoteColumn { get { return Columns["Note"]; } }

            public FieldNoteRow NewFieldNoteRow() { return (FieldNoteRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new FieldNoteRow(builder); }
            protected override Type GetRowType() { return typeof(FieldNoteRow); }
            protected override DataTable CreateInstance() { return new FieldNoteDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // Relays each accepted change to typed subscribers after RowChanged.
                FieldNoteRowChanged?.Invoke(this, new FieldNoteRowChangeEvent((FieldNoteRow)e.Row, e.Action));
            }
            public event FieldNoteRowChangeEventHandler FieldNoteRowChanged;
        }

        public partial class FieldNoteRow : DataRow
        {
            internal FieldNoteRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public long SurveyId { get { return (long)Typed(this, "SurveyId"); } set { this["SurveyId"] = value; } }
            /// <summary>
            /// A note that was never set throws here rather than reading as empty.
            /// </summary>
            public string Note { get { return (string)Typed(this, "Note"); } set { this["Note"] = value; } }
        }

        /// <summary>
        /// Argument object for FieldNoteRowChanged, holding the typed row and the action.
        /// </summary>
        public class FieldNoteRowChangeEvent : EventArgs
        {
            public FieldNoteRowChangeEvent(FieldNoteRow row, DataRowAction action) { Row = row; Action = action; }
            public FieldNoteRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class GPSAntennaDetailsDataTable : DataTable
        {
            /// <summary>
            /// Twelve columns. The first seven match GPSReceiverDetails and InstrumentDetails
            /// column for column, and five position and height doubles follow.
            /// </summary>
            public GPSAntennaDetailsDataTable() : base()
            {
                TableName = "GPSAntennaDetails";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("SurveyId", typeof(long)));
                Columns.Add(new DataColumn("Manufacturer", typeof(string)));
                Columns.Add(new DataColumn("Model", typeof(string)));
                Columns.Add(new DataColumn("SerialNumber", typeof(string)));
                // OriginalId is text, like OriginalObjectId in SurveyPoint; it is not compared
                // with ObjectId here.
                Columns.Add(new DataColumn("OriginalId", typeof(string)));
                Columns.Add(new DataColumn("Latitude", typeof(double)));
                Columns.Add(new DataColumn("Longitude", typeof(double)));
                // Altitude, EllipsiodalHeight and OrthometricHeight are three independent doubles;
                // nothing here computes one from another.
                Columns.Add(new DataColumn("Altitude", typeof(double)));
                Columns.Add(new DataColumn("EllipsiodalHeight", typeof(double)));
                Columns.Add(new DataColumn("OrthometricHeight", typeof(double)));
            }

            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn SurveyIdColumn { get { return Columns["SurveyId"]; } }
            public DataColumn ManufacturerColumn { get { return Columns["Manufacturer"]; } }
            public DataColumn ModelColumn { get { return Columns["Model"]; } }
            public DataColumn SerialNumberColumn { get { return Columns["SerialNumber"]; } }
            public DataColumn OriginalIdColumn { get { return Columns["OriginalId"]; } }
            public DataColumn LatitudeColumn { get { return Columns["Latitude"]; } }
            public DataColumn LongitudeColumn { get { return Columns["Longitude"]; } }
            public DataColumn AltitudeColumn { get { return Columns["Altitude"]; } }
            public DataColumn EllipsiodalHeightColumn { get { return Columns["EllipsiodalHeight"]; } }
            public DataColumn OrthometricHeightColumn { get { return Columns["OrthometricHeight"]; } }

            public GPSAntennaDetailsRow NewGPSAntennaDetailsRow() { return (GPSAntennaDetailsRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new GPSAntennaDetailsRow(builder); }
            protected override Type GetRowType() { return typeof(GPSAntennaDetailsRow); }
            protected override DataTable CreateInstance() { return new GPSAntennaDetailsDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The untyped RowChanged runs first, then GPSAntennaDetailsRowChanged fires with
                // the cast row and the same action.
                GPSAntennaDetailsRowChanged?.Invoke(this, new GPSAntennaDetailsRowChangeEvent((GPSAntennaDetailsRow)e.Row, e.Action));
            }
            public event GPSAntennaDetailsRowChangeEventHandler GPSAntennaDetailsRowChanged;
        }

        public partial class GPSAntennaDetailsRow : DataRow
        {
            internal GPSAntennaDetailsRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public long SurveyId { get { return (long)Typed(this, "SurveyId"); } set { this["SurveyId"] = value; } }
            public string Manufacturer { get { return (string)Typed(this, "Manufacturer"); } set { this["Manufacturer"] = value; } }
            public string Model { get { return (string)Typed(this, "Model"); } set { this["Model"] = value; } }
            public string SerialNumber { get { return (string)Typed(this, "SerialNumber"); } set { this["SerialNumber"] = value; } }
            public string OriginalId { get { return (string)Typed(this, "OriginalId"); } set { this["OriginalId"] = value; } }
            public double Latitude { get { return (double)Typed(this, "Latitude"); } set { this["Latitude"] = value; } }
            public double Longitude { get { return (double)Typed(this, "Longitude"); } set { this["Longitude"] = value; } }
            public double Altitude { get { return (double)Typed(this, "Altitude"); } set { this["Altitude"] = value; } }
            /// <summary>
            /// The string used here must match the constructor's column name exactly, including its
            /// spelling, or the getter and setter throw ArgumentException.
            /// </summary>
            public double EllipsiodalHeight { get { return (double)Typed(this, "EllipsiodalHeight"); } set { this["EllipsiodalHeight"] = value; } }
            public double OrthometricHeight { get { return (double)Typed(this, "OrthometricHeight"); } set { this["OrthometricHeight"] = value; } }
        }

        /// <summary>
        /// Argument object for GPSAntennaDetailsRowChanged, holding the typed row and the action.
        /// </summary>
        public class GPSAntennaDetailsRowChangeEvent : EventArgs
        {
            public GPSAntennaDetailsRowChangeEvent(GPSAntennaDetailsRow row, DataRowAction action) { Row = row; Action = action; }
            public GPSAntennaDetailsRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class GPSReceiverDetailsDataTable : DataTable
        {
            /// <summary>
            /// Seven columns, exactly the identification block shared with the antenna and
            /// instrument tables, with no measurement columns.
            /// </summary>
            public GPSReceiverDetailsDataTable() : base()
            {
                TableName = "GPSReceiverDetails";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("SurveyId", typeof(long)));
                Columns.Add(new DataColumn("Manufacturer", typeof(string)));
                Columns.Add(new DataColumn("Model", typeof(string)));
                Columns.Add(new DataColumn("SerialNumber", typeof(string)));
                Columns.Add(new DataColumn("OriginalId", typeof(string)));
            }

            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn SurveyIdColumn { get { return Columns["SurveyId"]; } }
            public DataColumn ManufacturerColumn { get { return Columns["Manufacturer"]; } }
            public DataColumn ModelColumn { get { return Columns["Model"]; } }
            public DataColumn SerialNumberColumn { get { return Columns["SerialNumber"]; } }
            public DataColumn OriginalIdColumn { get { return Columns["OriginalId"]; } }

            public GPSReceiverDetailsRow NewGPSReceiverDetailsRow() { return (GPSReceiverDetailsRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new GPSReceiverDetailsRow(builder); }
            protected override Type GetRowType() { return typeof(GPSReceiverDetailsRow); }
            protected override DataTable CreateInstance() { return new GPSReceiverDetailsDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The untyped RowChanged runs first, then GPSReceiverDetailsRowChanged fires with
                // the cast row and the same action.
                GPSReceiverDetailsRowChanged?.Invoke(this, new GPSReceiverDetailsRowChangeEvent((GPSReceiverDetailsRow)e.Row, e.Action));
            }
            public event GPSReceiverDetailsRowChangeEventHandler GPSReceiverDetailsRowChanged;
        }

        public partial class GPSReceiverDetailsRow : DataRow
        {
            internal GPSReceiverDetailsRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public long SurveyId { get { return (long)Typed(this, "SurveyId"); } set { this["SurveyId"] = value; } }
            public string Manufacturer { get { return (string)Typed(this, "Manufacturer"); } set { this["Manufacturer"] = value; } }
            public string Model { get { return (string)Typed(this, "Model"); } set { this["Model"] = value; } }
            /// <summary>
            /// SerialNumber is text, so leading zeros and letters are kept as entered.
            /// </summary>
            public string SerialNumber { get { return (string)Typed(this, "SerialNumber"); } set { this["SerialNumber"] = value; } }
            public string OriginalId { get { return (string)Typed(this, "OriginalId"); } set { this["OriginalId"] = value; } }
        }

        /// <summary>
        /// Argument object for GPSReceiverDetailsRowChanged, holding the typed row and the action.
        /// </summary>
        public class GPSReceiverDetailsRowChangeEvent : EventArgs
        {
            public GPSReceiverDetailsRowChangeEvent(GPSReceiverDetailsRow row, DataRowAction action) { Row = row; Action = action; }
            public GPSReceiverDetailsRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class InstrumentDetailsDataTable : DataTable
        {
            /// <summary>
            /// Twenty-one columns: the shared seven, then thirteen doubles and one bool,
            /// ApplyRefractionCoefficient, at index 18.
            /// </summary>
            public InstrumentDetailsDataTable() : base()
            {
                TableName = "InstrumentDetails";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("SurveyId", typeof(long)));
                Columns.Add(new DataColumn("Manufacturer", typeof(string)));
                Columns.Add(new DataColumn("Model", typeof(string)));
                Columns.Add(new DataColumn("SerialNumber", typeof(string)));
                Columns.Add(new DataColumn("OriginalId", typeof(string)));
                Columns.Add(new DataColumn("HorizontalAnglePrecision", typeof(double)));
                Columns.Add(new DataColumn("ZenithAnglePrecision", typeof(double)));
                // EdmAccuracyConstant and EdmAccuracyPPM are stored separately; no distance error
                // is computed from them in this file.
                Columns.Add(new DataColumn("EdmAccuracyConstant", typeof(double)));
                Columns.Add(new DataColumn("EdmAccuracyPPM", typeof(double)));
                Columns.Add(new DataColumn("EdmVerticalOffset", typeof(double)));
                Columns.Add(new DataColumn("HorizontalCollimation", typeof(double)));
                Columns.Add(new DataColumn("VerticalCollimation", typeof(double)));
                Columns.Add(new DataColumn("StadiaFactor", typeof(double)));
                Columns.Add(new DataColumn("CarrierWavelength", typeof(double)));
                Columns.Add(new DataColumn("RefractiveIndex", typeof(double)));
                Columns.Add(new DataColumn("RefractionCoefficient", typeof(double)));
                // A bool column with no default. RefractionCoefficient is stored whatever this
                // flag holds, and on a new row the flag's getter throws instead of reading false.
                Columns.Add(new DataColumn("ApplyRefractionCoefficient", typeof(bool)));
                Columns.Add(new DataColumn("Sphericity", typeof(double)));
                Columns.Add(new DataColumn("PrismEccentricity", typeof(double)));
            }

            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn SurveyIdColumn { get { return Columns["SurveyId"]; } }
            public DataColumn ManufacturerColumn { get { return Columns["Manufacturer"]; } }
            public DataColumn ModelColumn { get { return Columns["Model"]; } }
            public DataColumn SerialNumberColumn { get { return Columns["SerialNumber"]; } }
            public DataColumn OriginalIdColumn { get { return Columns["OriginalId"]; } }
            public DataColumn HorizontalAnglePrecisionColumn { get { return Columns["HorizontalAnglePrecision"]; } }
            public DataColumn ZenithAnglePrecisionColumn { get { return Columns["ZenithAnglePrecision"]; } }
            public DataColumn EdmAccuracyConstantColumn { get { return Columns["EdmAccuracyConstant"]; } }
            public DataColumn EdmAccuracyPPMColumn { get { return Columns["EdmAccuracyPPM"]; } }
            public DataColumn EdmVerticalOffsetColumn { get { return Columns["EdmVerticalOffset"]; } }
            public DataColumn HorizontalCollimationColumn { get { return Columns["HorizontalCollimation"]; } }
            public DataColumn VerticalCollimationColumn { get { return Columns["VerticalCollimation"]; } }
            public DataColumn StadiaFactorColumn { get { return Columns["StadiaFactor"]; } }
            public DataColumn CarrierWavelengthColumn { get { return Columns["CarrierWavelength"]; } }
            public DataColumn RefractiveIndexColumn { get { return Columns["RefractiveIndex"]; } }
            public DataColumn RefractionCoefficientColumn { get { return Columns["RefractionCoefficient"]; } }
            public DataColumn ApplyRefractionCoefficientColumn { get { return Columns["ApplyRefractionCoefficient"]; } }
            public DataColumn SphericityColumn { get { return Columns["Sphericity"]; } }
            public DataColumn PrismEccentricityColumn { get { return Columns["PrismEccentricity"]; } }

            public InstrumentDetailsRow NewInstrumentDetailsRow() { return (InstrumentDetailsRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new InstrumentDetailsRow(builder); }
            protected override Type GetRowType() { return typeof(InstrumentDetailsRow); }
            protected override DataTable CreateInstance() { return new InstrumentDetailsDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The untyped RowChanged runs first, then InstrumentDetailsRowChanged fires with
                // the cast row and the same action.
                InstrumentDetailsRowChanged?.Invoke(this, new InstrumentDetailsRowChangeEvent((InstrumentDetailsRow)e.Row, e.Action));
            }
            public event InstrumentDetailsRowChangeEventHandler InstrumentDetailsRowChanged;
        }

        public partial class InstrumentDetailsRow : DataRow
        {
            internal InstrumentDetailsRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public long SurveyId { get { return (long)Typed(this, "SurveyId"); } set { this["SurveyId"] = value; } }
            public string Manufacturer { get { return (string)Typed(this, "Manufacturer"); } set { this["Manufacturer"] = value; } }
            public string Model { get { return (string)Typed(this, "Model"); } set { this["Model"] = value; } }
            public string SerialNumber { get { return (string)Typed(this, "SerialNumber"); } set { this["SerialNumber"] = value; } }
            public string OriginalId { get { return (string)Typed(this, "OriginalId"); } set { this["OriginalId"] = value; } }
            public double HorizontalAnglePrecision { get { return (double)Typed(this, "HorizontalAnglePrecision"); } set { this["HorizontalAnglePrecision"] = value; } }
            public double ZenithAnglePrecision { get { return (double)Typed(this, "ZenithAnglePrecision"); } set { this["ZenithAnglePrecision"] = value; } }
            public double EdmAccuracyConstant { get { return (double)Typed(this, "EdmAccuracyConstant"); } set { this["EdmAccuracyConstant"] = value; } }
            public double EdmAccuracyPPM { get { return (double)Typed(this, "EdmAccuracyPPM"); } set { this["EdmAccuracyPPM"] = value; } }
            public double EdmVerticalOffset { get { return (double)Typed(this, "EdmVerticalOffset"); } set { this["EdmVerticalOffset"] = value; } }
            public double HorizontalCollimation { get { return (double)Typed(this, "HorizontalCollimation"); } set { this["HorizontalCollimation"] = value; } }
            public double VerticalCollimation { get { return (double)Typed(this, "VerticalCollimation"); } set { this["VerticalCollimation"] = value; } }
            public double StadiaFactor { get { return (double)Typed(this, "StadiaFactor"); } set { this["StadiaFactor"] = value; } }
            public double CarrierWavelength { get { return (double)Typed(this, "CarrierWavelength"); } set { this["CarrierWavelength"] = value; } }
            public double RefractiveIndex { get { return (double)Typed(this, "RefractiveIndex"); } set { this["RefractiveIndex"] = value; } }
            public double RefractionCoefficient { get { return (double)Typed(this, "RefractionCoefficient"); } set { this["RefractionCoefficient"] = value; } }
            /// <summary>
            /// Unboxes to bool through Typed. Callers that treat a missing flag as false must test
            /// IsNull first.
            /// </summary>
            public bool ApplyRefractionCoefficient { get { return (bool)Typed(this, "ApplyRefractionCoefficient"); } set { this["ApplyRefractionCoefficient"] = value; } }
            public double Sphericity { get { return (double)Typed(this, "Sphericity"); } set { this["Sphericity"] = value; } }
            public double PrismEccentricity { get { return (double)Typed(this, "PrismEccentricity"); } set { this["PrismEccentricity"] = value; } }
        }

        /// <summary>
        /// Argument object for InstrumentDetailsRowChanged, holding the typed row and the action.
        /// </summary>
        public class InstrumentDetailsRowChangeEvent : EventArgs
        {
            public InstrumentDetailsRowChangeEvent(InstrumentDetailsRow row, DataRowAction action) { Row = row; Action = action; }
            public InstrumentDetailsRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

        public partial class UnitsDataTable : DataTable
        {
            /// <summary>
            /// Seventeen columns: the three long ids and fourteen unit names, all text with no
            /// default and no list of allowed values.
            /// </summary>
            public UnitsDataTable() : base()
            {
                TableName = "Units";
                Columns.Add(NewObjectIdColumn());
                Columns.Add(new DataColumn("ProjectId", typeof(long)));
                Columns.Add(new DataColumn("SurveyId", typeof(long)));
                Columns.Add(new DataColumn("AngularUnit", typeof(string)));
                Columns.Add(new DataColumn("AreaUnit", typeof(string)));
                Columns.Add(new DataColumn("DiameterUnit", typeof(string)));
                Columns.Add(new DataColumn("DirectionUnit", typeof(string)));
                Columns.Add(new DataColumn("ElevationUnit", typeof(string)));
                Columns.Add(new DataColumn("FlowUnit", typeof(string)));
                Columns.Add(new DataColumn("HeightUnit", typeof(string)));
                // A separate column from AngularUnit, so the two can hold different units, and
                // nothing here copies one into the other.
                Columns.Add(new DataColumn("LatLongAngularUnit", typeof(string)));
                Columns.Add(new DataColumn("LinearUnit", typeof(string)));
                Columns.Add(new DataColumn("PressureUnit", typeof(string)));
                Columns.Add(new DataColumn("TemperatureUnit", typeof(string)));
                Columns.Add(new DataColumn("VelocityUnit", typeof(string)));
                Columns.Add(new DataColumn("VolumeUnit", typeof(string)));
                Columns.Add(new DataColumn("WidthUnit", typeof(string)));
            }

            public DataColumn ObjectIdColumn { get { return Columns["ObjectId"]; } }
            public DataColumn ProjectIdColumn { get { return Columns["ProjectId"]; } }
            public DataColumn SurveyIdColumn { get { return Columns["SurveyId"]; } }
            public DataColumn AngularUnitColumn { get { return Columns["AngularUnit"]; } }
            public DataColumn AreaUnitColumn { get { return Columns["AreaUnit"]; } }
            public DataColumn DiameterUnitColumn { get { return Columns["DiameterUnit"]; } }
            public DataColumn DirectionUnitColumn { get { return Columns["DirectionUnit"]; } }
            public DataColumn ElevationUnitColumn { get { return Columns["ElevationUnit"]; } }
            public DataColumn FlowUnitColumn { get { return Columns["FlowUnit"]; } }
            public DataColumn HeightUnitColumn { get { return Columns["HeightUnit"]; } }
            public DataColumn LatLongAngularUnitColumn { get { return Columns["LatLongAngularUnit"]; } }
            public DataColumn LinearUnitColumn { get { return Columns["LinearUnit"]; } }
            public DataColumn PressureUnitColumn { get { return Columns["PressureUnit"]; } }
            public DataColumn TemperatureUnitColumn { get { return Columns["TemperatureUnit"]; } }
            public DataColumn VelocityUnitColumn { get { return Columns["VelocityUnit"]; } }
            public DataColumn VolumeUnitColumn { get { return Columns["VolumeUnit"]; } }
            public DataColumn WidthUnitColumn { get { return Columns["WidthUnit"]; } }

            public UnitsRow NewUnitsRow() { return (UnitsRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new UnitsRow(builder); }
            protected override Type GetRowType() { return typeof(UnitsRow); }
            protected override DataTable CreateInstance() { return new UnitsDataTable(); }
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                // The untyped RowChanged runs first, then UnitsRowChanged fires with the cast row
                // and the same action.
                UnitsRowChanged?.Invoke(this, new UnitsRowChangeEvent((UnitsRow)e.Row, e.Action));
            }
            public event UnitsRowChangeEventHandler UnitsRowChanged;
        }

        public partial class UnitsRow : DataRow
        {
            internal UnitsRow(DataRowBuilder rb) : base(rb) { }
            public long ObjectId { get { return (long)Typed(this, "ObjectId"); } set { this["ObjectId"] = value; } }
            public long ProjectId { get { return (long)Typed(this, "ProjectId"); } set { this["ProjectId"] = value; } }
            public long SurveyId { get { return (long)Typed(this, "SurveyId"); } set { this["SurveyId"] = value; } }
            public string AngularUnit { get { return (string)Typed(this, "AngularUnit"); } set { this["AngularUnit"] = value; } }
            public string AreaUnit { get { return (string)Typed(this, "AreaUnit"); } set { this["AreaUnit"] = value; } }
            public string DiameterUnit { get { return (string)Typed(this, "DiameterUnit"); } set { this["DiameterUnit"] = value; } }
            public string DirectionUnit { get { return (string)Typed(this, "DirectionUnit"); } set { this["DirectionUnit"] = value; } }
            public string ElevationUnit { get { return (string)Typed(this, "ElevationUnit"); } set { this["ElevationUnit"] = value; } }
            public string FlowUnit { get { return (string)Typed(this, "FlowUnit"); } set { this["FlowUnit"] = value; } }
            public string HeightUnit { get { return (string)Typed(this, "HeightUnit"); } set { this["HeightUnit"] = value; } }
            public string LatLongAngularUnit { get { return (string)Typed(this, "LatLongAngularUnit"); } set { this["LatLongAngularUnit"] = value; } }
            /// <summary>
            /// Each unit getter throws on DBNull, so a Units row read for one unit must have that
            /// particular column filled, even if the others are empty.
            /// </summary>
            public string LinearUnit { get { return (string)Typed(this, "LinearUnit"); } set { this["LinearUnit"] = value; } }
            public string PressureUnit { get { return (string)Typed(this, "PressureUnit"); } set { this["PressureUnit"] = value; } }
            public string TemperatureUnit { get { return (string)Typed(this, "TemperatureUnit"); } set { this["TemperatureUnit"] = value; } }
            public string VelocityUnit { get { return (string)Typed(this, "VelocityUnit"); } set { this["VelocityUnit"] = value; } }
            public string VolumeUnit { get { return (string)Typed(this, "VolumeUnit"); } set { this["VolumeUnit"] = value; } }
            public string WidthUnit { get { return (string)Typed(this, "WidthUnit"); } set { this["WidthUnit"] = value; } }
        }

        /// <summary>
        /// Argument object for UnitsRowChanged, holding the typed row and the action.
        /// </summary>
        public class UnitsRowChangeEvent : EventArgs
        {
            public UnitsRowChangeEvent(UnitsRow row, DataRowAction action) { Row = row; Action = action; }
            public UnitsRow Row { get; private set; }
            public DataRowAction Action { get; private set; }
        }

    }
}
