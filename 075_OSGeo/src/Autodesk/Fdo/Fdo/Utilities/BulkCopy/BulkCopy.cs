// The feature data utilities' bulk copy engine (Autodesk.Fdo.Fdo.Utilities.BulkCopy), written from
// the bulk copy program's calls: a copy is a set of schema/class/property mappings from a source (a
// connection, or a feature reader over a map layer) to a target connection, with its options; Execute
// makes each mapped class in the target when it is missing (the mapped properties, with the target
// names, and the geometry's spatial context), then inserts each source feature, reporting progress
// every so many objects; errors go to the log file when they are to be ignored. The mapping and the
// options are saved and read back as XML.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml.Linq;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;

namespace Autodesk.Fdo.Fdo.Utilities.BulkCopy
{
    /// <summary>
    /// The values are powers of two so that they combine with a bitwise OR into the integer
    /// Options. For example, 5 means IgnoreInsertErrors together with IgnoreCoordinateSystem.
    /// </summary>
    [Flags]
    public enum BulkCopyOptions
    {
        IgnoreInsertErrors = 1,
        IgnoreUnmatchedData = 2,
        IgnoreCoordinateSystem = 4,
        UseDefaultTessellationTolerance = 8
    }

    /// <summary>
    /// A handler sets CancelRequested to stop Execute after the report it is handling.
    /// </summary>
    public enum ProgressStatus
    {
        Continue,
        CancelRequested
    }

    /// <summary>What a progress report tells: the objects copied so far; the handler may ask to cancel.</summary>
    public interface IProgressArgs
    {
        int Count { get; }
        ProgressStatus Status { get; set; }
    }

    /// <summary>
    /// Every report of one Execute call passes the same ProgressArgs object, so Count keeps rising
    /// across classes and a Status once set stays set.
    /// </summary>
    public delegate void ObjectAddedEventHandler(IProgressArgs args);

    /// <summary>
    /// Status starts as Continue because that is the enum's zero value.
    /// </summary>
    internal class ProgressArgs : IProgressArgs
    {
        public int Count { get; set; }
        public ProgressStatus Status { get; set; }
    }

    /// <summary>
    /// A null or empty TargetPropertyName means the source name is used on the target too.
    /// </summary>
    public class MappingProperty
    {
        public string SourcePropertyName { get; set; }
        public string TargetPropertyName { get; set; }
    }

    /// <summary>
    /// A null or empty TargetClassName falls back to SourceClassName in Execute.
    /// </summary>
    public class MappingClass
    {
        public MappingClass() { MappingProperties = new MappingPropertyCollection(); }
        public string SourceClassName { get; set; }
        public string TargetClassName { get; set; }
        public MappingPropertyCollection MappingProperties { get; private set; }
    }

    /// <summary>
    /// An empty target schema name falls back to the source schema name, and an empty source schema
    /// name lets FindClass search every source schema.
    /// </summary>
    public class MappingSchema
    {
        public MappingSchema() { MappingClasses = new MappingClassCollection(); }
        public string SourceSchemaName { get; set; }
        public string TargetSchemaName { get; set; }
        public MappingClassCollection MappingClasses { get; private set; }
    }

    /// <summary>
    /// Items keep their insertion order, which is the order Execute makes classes and copies them;
    /// the only way to remove items is Clear.
    /// </summary>
    public class MappingCollection<T> : IEnumerable<T>
    {
        private readonly List<T> items = new List<T>();
        public int Count { get { return items.Count; } }
        public T this[int index] { get { return items[index]; } }
        public void Add(T item) { items.Add(item); }
        public void Clear() { items.Clear(); }
        public IEnumerator<T> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    /// <summary>
    /// One named collection per mapping level, so the mapping tree reads schema, then class, then
    /// property.
    /// </summary>
    public class MappingSchemaCollection : MappingCollection<MappingSchema> { }
    public class MappingClassCollection : MappingCollection<MappingClass> { }
    public class MappingPropertyCollection : MappingCollection<MappingProperty> { }

    /// <summary>A relate of a layer's feature source (its name and the delimiter of its attribute names).</summary>
    public class JoinData
    {
        public string Name { get; set; }
        public string Delimiters { get; set; }
    }

    /// <summary>The extensions of a layer's feature source: calculated properties and relates.</summary>
    public class Extension
    {
        public Extension()
        {
            CalculatedProperties = new List<string>();
            Joins = new List<JoinData>();
        }

        public List<string> CalculatedProperties { get; private set; }
        public List<JoinData> Joins { get; private set; }
    }

    /// <summary>Source and target paths of the trees, each way.</summary>
    public class PathMapping
    {
        public PathMapping()
        {
            SrcToTargetPathMapping = new Dictionary<string, string>();
            TargetToSrcPathMapping = new Dictionary<string, string>();
        }

        public Dictionary<string, string> SrcToTargetPathMapping { get; private set; }
        public Dictionary<string, string> TargetToSrcPathMapping { get; private set; }
    }

    /// <summary>
    /// Set the connections or source reader, the spatial context readers, the mappings and Options,
    /// then call Execute; WriteXml and ReadXml store and restore the mappings and options.
    /// </summary>
    public class BulkCopy
    {
        public BulkCopy()
        {
            MappingSchemas = new MappingSchemaCollection();
            // The default of 1 is also what WriteXml saves when nothing else is set.
            TransactionSize = 1;
        }

        public IConnection SourceConnection { get; set; }
        public IConnection TargetConnection { get; set; }
        /// <summary>When set, the features come from this reader instead of the source connection.</summary>
        public IFeatureReader SourceFeatureReader { get; set; }
        /// <summary>
        /// Execute reads each spatial context reader to its end once, when it starts, and works on
        /// the copies from then on.
        /// </summary>
        public ISpatialContextReader SourceSpatialContexts { get; set; }
        public ISpatialContextReader TargetSpatialContexts { get; set; }
        public MappingSchemaCollection MappingSchemas { get; private set; }
        /// <summary>The BulkCopyOptions flags.</summary>
        public int Options { get; set; }
        public int TransactionSize { get; set; }
        /// <summary>
        /// Saved with the round-trip format "R" so ReadXml gets the same double back.
        /// </summary>
        public double TargetTessellationTolerance { get; set; }
        /// <summary>
        /// When this is null or empty, insert errors that are ignored leave no record.
        /// </summary>
        public string LogFile { get; set; }

        public event ObjectAddedEventHandler ObjectAdded;

        /// <summary>
        /// True when the option's bit is set; for example, Options 6 with IgnoreCoordinateSystem
        /// (4) gives 6 &amp; 4 = 4, so the result is true.
        /// </summary>
        private bool Has(BulkCopyOptions option) { return (Options & (int)option) != 0; }

        /// <summary>
        /// An interval of 1 raises ObjectAdded after every feature.
        /// </summary>
        public int Execute() { return Execute(1); }

        /// <summary>Copies every mapped class; ObjectAdded is raised after each notifyInterval objects.
        /// Answers the number of objects copied.</summary>
        public int Execute(int notifyInterval)
        {
            if (TargetConnection == null)
                throw new InvalidOperationException("The target connection is not set.");
            // Either source is enough; when SourceFeatureReader is set, the source connection is
            // not used for class definitions or features.
            if (SourceConnection == null && SourceFeatureReader == null)
                throw new InvalidOperationException("The source connection is not set.");
            // One ProgressArgs serves all classes, so Count is the total across every mapping and
            // the notify interval counts across class boundaries.
            var progress = new ProgressArgs();
            List<SpatialContextInfo> sourceContexts = Read(SourceSpatialContexts);
            // The target list grows as TargetContext creates contexts, so later classes of this
            // run reuse them instead of creating them again.
            List<SpatialContextInfo> targetContexts = Read(TargetSpatialContexts);
            foreach (MappingSchema mappingSchema in MappingSchemas)
            {
                foreach (MappingClass mappingClass in mappingSchema.MappingClasses)
                {
                    // With a SourceFeatureReader, every mapped class takes the reader's own class
                    // definition, whatever SourceClassName says.
                    ClassDefinition source = SourceClass(mappingSchema, mappingClass);
                    string targetSchemaName = string.IsNullOrEmpty(mappingSchema.TargetSchemaName) ? mappingSchema.SourceSchemaName : mappingSchema.TargetSchemaName;
                    string targetClassName = string.IsNullOrEmpty(mappingClass.TargetClassName) ? mappingClass.SourceClassName : mappingClass.TargetClassName;
                    // The target class is made, when missing, before any of its features are
                    // copied, so a failure here stops the run before any insert for this class.
                    ClassDefinition target = TargetClass(targetSchemaName, targetClassName, source, mappingClass, sourceContexts, targetContexts);
                    // Math.Max turns a zero or negative interval into 1, which keeps the modulo in
                    // CopyFeatures from dividing by zero. False means a cancel was requested: the
                    // count so far is returned, and later classes are neither made nor copied.
                    if (!CopyFeatures(source, target, mappingClass, progress, Math.Max(1, notifyInterval)))
                        return progress.Count;
                }
            }
            return progress.Count;
        }

        private static string TargetName(MappingProperty mp)
        {
            return string.IsNullOrEmpty(mp.TargetPropertyName) ? mp.SourcePropertyName : mp.TargetPropertyName;
        }

        /// <summary>
        /// The source connection is described again for each mapped class; a class that cannot be
        /// found throws with its qualified name.
        /// </summary>
        private ClassDefinition SourceClass(MappingSchema mappingSchema, MappingClass mappingClass)
        {
            if (SourceFeatureReader != null)
                return SourceFeatureReader.GetClassDefinition();
            ClassDefinition cls = FindClass(Describe(SourceConnection), mappingSchema.SourceSchemaName, mappingClass.SourceClassName);
            if (cls == null)
                throw new InvalidOperationException("The source class '" + mappingSchema.SourceSchemaName + ":" + mappingClass.SourceClassName + "' does not exist.");
            return cls;
        }

        private static FeatureSchemaCollection Describe(IConnection connection)
        {
            // The using block disposes the command once Execute has returned the schema
            // collection.
            using (var describe = (IDescribeSchema)connection.CreateCommand(CommandType.CommandType_DescribeSchema))
                return describe.Execute();
        }

        /// <summary>
        /// With an empty schema name, every schema is searched and the first one holding the class,
        /// in collection order, wins. A null lookup is taken to mean not found.
        /// </summary>
        private static ClassDefinition FindClass(FeatureSchemaCollection schemas, string schemaName, string className)
        {
            foreach (FeatureSchema schema in schemas)
                if (string.IsNullOrEmpty(schemaName) || schema.Name == schemaName)
                {
                    ClassDefinition cls = schema.Classes[className];
                    if (cls != null)
                        return cls;
                }
            return null;
        }

        /// <summary>The target class; a missing one is made of the mapped properties (and the source's
        /// identity), its geometry in the target's spatial context of the source's coordinate system.</summary>
        private ClassDefinition TargetClass(string schemaName, string className, ClassDefinition source, MappingClass mappingClass,
            List<SpatialContextInfo> sourceContexts, List<SpatialContextInfo> targetContexts)
        {
            FeatureSchemaCollection schemas = Describe(TargetConnection);
            ClassDefinition existing = FindClass(schemas, schemaName, className);
            // An existing target is used as it stands: only the coordinate systems are compared
            // here, and property mismatches surface per feature in CopyFeatures.
            if (existing != null)
            {
                CheckCoordinateSystems(source, existing, sourceContexts, targetContexts);
                return existing;
            }

            // A feature source gives a FeatureClass so a geometry property can be attached; any
            // other source gives a plain Class with the same description.
            ClassDefinition made = source is FeatureClass ? (ClassDefinition)new FeatureClass(className, source.Description) : new Class(className, source.Description);
            foreach (MappingProperty mp in mappingClass.MappingProperties)
            {
                PropertyDefinition sp = source.Properties[mp.SourcePropertyName];
                // A mapped property the source lacks is skipped under IgnoreUnmatchedData;
                // otherwise the run throws before anything is applied to the target.
                if (sp == null)
                {
                    if (Has(BulkCopyOptions.IgnoreUnmatchedData))
                        continue;
                    throw new InvalidOperationException("The source property '" + mp.SourcePropertyName + "' does not exist.");
                }
                PropertyDefinition tp = CopyProperty(sp, TargetName(mp), sourceContexts, targetContexts);
                made.Properties.Add(tp);
                DataPropertyDefinition data = tp as DataPropertyDefinition;
                // Only data properties that are identity properties of the source become identity
                // properties of the target.
                if (data != null && source.IdentityProperties.Contains(sp.Name))
                    made.IdentityProperties.Add(data);
                // When several geometric properties are mapped, the last one becomes the class's
                // GeometryProperty.
                if (tp is GeometricPropertyDefinition && made is FeatureClass)
                    ((FeatureClass)made).GeometryProperty = (GeometricPropertyDefinition)tp;
            }
            if (made.IdentityProperties.Count == 0)
            {
                // The target keeps its own numbering when the source's identity is not copied.
                var id = new DataPropertyDefinition(UniqueName(made, "FeatId"), "") { DataType = DataType.DataType_Int32, Nullable = false, IsAutoGenerated = true, ReadOnly = true };
                // The new key goes first among the properties. UniqueName avoids a clash with a
                // mapped property already called FeatId: in that case the key is named FeatId1.
                made.Properties.Insert(0, id);
                made.IdentityProperties.Add(id);
            }

            // The class joins the target schema of that name. When no such schema exists and the
            // target holds only one schema, the first described schema takes it; otherwise a new
            // schema is made.
            FeatureSchema schema = schemas[schemaName];
            if (schema == null && schemas.Count > 0 && !TargetConnection.SchemaCapabilities.SupportsMultipleSchemas)
                schema = schemas[0];
            if (schema == null)
                schema = new FeatureSchema(schemaName, "");
            schema.Classes.Add(made);
            // The whole schema, with the class just added, is applied in one ApplySchema command.
            using (var apply = (IApplySchema)TargetConnection.CreateCommand(CommandType.CommandType_ApplySchema))
            {
                apply.FeatureSchema = schema;
                apply.Execute();
            }
            // The class is read back from the target so the definition used for inserts is the one
            // the target now describes, not the one built here.
            return FindClass(Describe(TargetConnection), schema.Name, className);
        }

        /// <summary>
        /// The name is tried bare, then with 1, 2 and so on appended; for example, with FeatId and
        /// FeatId1 both taken, the loop ends at FeatId2.
        /// </summary>
        private static string UniqueName(ClassDefinition cls, string name)
        {
            string unique = name;
            for (int i = 1; cls.Properties.Contains(unique); i++)
                unique = name + i.ToString(CultureInfo.InvariantCulture);
            return unique;
        }

        /// <summary>
        /// Data properties keep their type, size, nullability, flags and default value; geometric
        /// properties keep their geometry types and dimensions and get a target spatial context.
        /// Any other property kind throws.
        /// </summary>
        private PropertyDefinition CopyProperty(PropertyDefinition sp, string name, List<SpatialContextInfo> sourceContexts, List<SpatialContextInfo> targetContexts)
        {
            DataPropertyDefinition sd = sp as DataPropertyDefinition;
            if (sd != null)
                return new DataPropertyDefinition(name, sd.Description)
                {
                    DataType = sd.DataType, Length = sd.Length, Precision = sd.Precision, Scale = sd.Scale, Nullable = sd.Nullable,
                    ReadOnly = sd.ReadOnly, IsAutoGenerated = sd.IsAutoGenerated, DefaultValue = sd.DefaultValue
                };
            GeometricPropertyDefinition sg = sp as GeometricPropertyDefinition;
            if (sg != null)
                return new GeometricPropertyDefinition(name, sg.Description)
                {
                    GeometryTypes = sg.GeometryTypes, HasElevation = sg.HasElevation, HasMeasure = sg.HasMeasure,
                    SpatialContextAssociation = TargetContext(sg.SpatialContextAssociation, sourceContexts, targetContexts)
                };
            throw new InvalidOperationException("The property '" + sp.Name + "' cannot be copied.");
        }

        /// <summary>The target's spatial context of the source context's coordinate system; one is
        /// made (with the source's name) when the target has none of it.</summary>
        private string TargetContext(string sourceName, List<SpatialContextInfo> sourceContexts, List<SpatialContextInfo> targetContexts)
        {
            // The source context is looked up by name, and the first source context is used when
            // the name is not found. For example, an association "Default" that is missing from a
            // list starting with "LL84" resolves to LL84.
            SpatialContextInfo sc = sourceContexts.Find(c => c.Name == sourceName) ?? (sourceContexts.Count > 0 ? sourceContexts[0] : null);
            // With no source contexts at all, the first target context is taken, or else the
            // source name is kept unchanged.
            if (sc == null)
                return targetContexts.Count > 0 ? targetContexts[0].Name : sourceName;
            // Target contexts are matched by coordinate system, not by name, so a differently
            // named target context with the same system is reused.
            SpatialContextInfo same = targetContexts.Find(c => SameCoordinateSystem(c, sc));
            if (same != null)
                return same.Name;
            // Under IgnoreCoordinateSystem, a mismatch falls back to the first target context
            // instead of creating one.
            if (targetContexts.Count > 0 && Has(BulkCopyOptions.IgnoreCoordinateSystem))
                return targetContexts[0].Name;
            // Creating a context with a name the target already uses for another system would
            // clash, so the run stops here.
            if (targetContexts.Exists(c => c.Name == sc.Name))
                throw new InvalidOperationException("The target's spatial context '" + sc.Name + "' has another coordinate system than the source's.");
            // The new context copies every recorded field of the source context: extent,
            // tolerances and both forms of the coordinate system.
            using (var create = (ICreateSpatialContext)TargetConnection.CreateCommand(CommandType.CommandType_CreateSpatialContext))
            {
                create.Name = sc.Name;
                create.Description = sc.Description;
                create.CoordinateSystem = sc.CoordinateSystem;
                create.CoordinateSystemWkt = sc.CoordinateSystemWkt;
                create.ExtentType = sc.ExtentType;
                create.Extent = sc.Extent;
                create.XYTolerance = sc.XYTolerance;
                create.ZTolerance = sc.ZTolerance;
                create.Execute();
            }
            // Adding it to the list makes the rest of this run find it through the coordinate
            // system match above.
            targetContexts.Add(sc);
            return sc.Name;
        }

        /// <summary>
        /// The check applies only when both classes are feature classes with a geometry property,
        /// and a context missing from either list passes unchecked.
        /// </summary>
        private void CheckCoordinateSystems(ClassDefinition source, ClassDefinition target, List<SpatialContextInfo> sourceContexts, List<SpatialContextInfo> targetContexts)
        {
            FeatureClass sf = source as FeatureClass, tf = target as FeatureClass;
            if (Has(BulkCopyOptions.IgnoreCoordinateSystem) || sf == null || tf == null || sf.GeometryProperty == null || tf.GeometryProperty == null)
                return;
            SpatialContextInfo sc = sourceContexts.Find(c => c.Name == sf.GeometryProperty.SpatialContextAssociation);
            SpatialContextInfo tc = targetContexts.Find(c => c.Name == tf.GeometryProperty.SpatialContextAssociation);
            if (sc != null && tc != null && !SameCoordinateSystem(sc, tc))
                throw new InvalidOperationException("The coordinate system of '" + source.Name + "' (" + sc.CoordinateSystem + ") differs from the target's (" + tc.CoordinateSystem + ").");
        }

        /// <summary>
        /// When both sides have WKT, the WKT strings must be exactly equal; otherwise the names are
        /// compared case-insensitively with null read as empty. For example, "LL84" equals "ll84",
        /// and two contexts with no coordinate system are equal.
        /// </summary>
        private static bool SameCoordinateSystem(SpatialContextInfo a, SpatialContextInfo b)
        {
            if (!string.IsNullOrEmpty(a.CoordinateSystemWkt) && !string.IsNullOrEmpty(b.CoordinateSystemWkt))
                return a.CoordinateSystemWkt == b.CoordinateSystemWkt;
            return string.Equals(a.CoordinateSystem ?? "", b.CoordinateSystem ?? "", StringComparison.OrdinalIgnoreCase);
        }

        private bool CopyFeatures(ClassDefinition source, ClassDefinition target, MappingClass mappingClass, ProgressArgs progress, int notifyInterval)
        {
            // The select command is disposed once it has produced its reader, and the reader
            // itself stays open until the finally block.
            IFeatureReader reader = SourceFeatureReader;
            if (reader == null)
            {
                using (var select = (ISelect)SourceConnection.CreateCommand(CommandType.CommandType_Select))
                {
                    // No filter is set, so every feature of the source class is read.
                    select.SetFeatureClassName(source.QualifiedName);
                    reader = select.Execute();
                }
            }
            try
            {
                while (reader.ReadNext())
                {
                    try
                    {
                        // Each feature gets its own insert command, and only the values set for
                        // that feature are sent.
                        using (var insert = (IInsert)TargetConnection.CreateCommand(CommandType.CommandType_Insert))
                        {
                            insert.SetFeatureClassName(target.QualifiedName);
                            foreach (MappingProperty mp in mappingClass.MappingProperties)
                            {
                                PropertyDefinition sp = source.Properties[mp.SourcePropertyName];
                                PropertyDefinition tp = target.Properties[TargetName(mp)];
                                // A mapped property missing on either side is skipped under
                                // IgnoreUnmatchedData, or throws; the catch below treats that
                                // throw like any insert error.
                                if (sp == null || tp == null)
                                {
                                    if (Has(BulkCopyOptions.IgnoreUnmatchedData))
                                        continue;
                                    throw new InvalidOperationException("The property '" + mp.SourcePropertyName + "' has no match in '" + target.Name + "'.");
                                }
                                DataPropertyDefinition td = tp as DataPropertyDefinition;
                                if ((td != null && td.IsAutoGenerated) || reader.IsNull(sp.Name))
                                    continue;
                                insert.PropertyValues.Add(new PropertyValue(tp.Name, Value(reader, sp, tp)));
                            }
                            insert.Execute();
                        }
                        // Only successful inserts are counted.
                        progress.Count++;
                    }
                    catch (Exception error)
                    {
                        // Every exception, not only provider errors, is rethrown unless
                        // IgnoreInsertErrors is set; an ignored one is logged and the feature is
                        // skipped.
                        if (!Has(BulkCopyOptions.IgnoreInsertErrors))
                            throw;
                        Log(target.Name + ": " + error.Message);
                    }
                    // The test runs after failed features too, with Count unchanged. With an
                    // interval of 10, a failure right after the tenth copy raises the event again
                    // at 10, and a failing first feature raises it at 0.
                    if (progress.Count % notifyInterval == 0 && ObjectAdded != null)
                    {
                        ObjectAdded(progress);
                        if (progress.Status == ProgressStatus.CancelRequested)
                            return false;
                    }
                }
            }
            finally
            {
                // This runs on success, cancel or throw alike, and it closes a caller-supplied
                // SourceFeatureReader as well.
                reader.Close();
            }
            return true;
        }

        /// <summary>The source value as the target property's type (unmatched types converted, or
        /// refused unless unmatched data is to be ignored).</summary>
        private ValueExpression Value(IFeatureReader reader, PropertyDefinition sp, PropertyDefinition tp)
        {
            // Geometry is passed on exactly as read, with no transformation between spatial
            // contexts.
            if (sp is GeometricPropertyDefinition)
                return new GeometryValue(reader.GetGeometry(sp.Name));
            DataPropertyDefinition sd = (DataPropertyDefinition)sp, td = tp as DataPropertyDefinition;
            if (td == null)
                throw new InvalidOperationException("The property '" + sp.Name + "' does not match '" + tp.Name + "'.");
            object value = Read(reader, sd);
            // Different types are let through when the conversion widens or IgnoreUnmatchedData is
            // set. Convert can still fail, for example the string "abc" into an Int32 gives a
            // FormatException, which CopyFeatures then handles as an insert error.
            if (sd.DataType != td.DataType && !Has(BulkCopyOptions.IgnoreUnmatchedData) && !Widens(sd.DataType, td.DataType))
                throw new InvalidOperationException("The type of '" + sp.Name + "' (" + sd.DataType + ") does not match '" + tp.Name + "' (" + td.DataType + ").");
            switch (td.DataType)
            {
                case DataType.DataType_Boolean: return new BooleanValue(Convert.ToBoolean(value, CultureInfo.InvariantCulture));
                case DataType.DataType_Byte: return new ByteValue(Convert.ToByte(value, CultureInfo.InvariantCulture));
                case DataType.DataType_DateTime: return new DateTimeValue(Convert.ToDateTime(value, CultureInfo.InvariantCulture));
                // Decimal values travel as double: Read fetches them with GetDouble, and they are
                // written back from a double.
                case DataType.DataType_Decimal: return new DecimalValue(Convert.ToDouble(value, CultureInfo.InvariantCulture));
                case DataType.DataType_Double: return new DoubleValue(Convert.ToDouble(value, CultureInfo.InvariantCulture));
                case DataType.DataType_Int16: return new Int16Value(Convert.ToInt16(value, CultureInfo.InvariantCulture));
                case DataType.DataType_Int32: return new Int32Value(Convert.ToInt32(value, CultureInfo.InvariantCulture));
                case DataType.DataType_Int64: return new Int64Value(Convert.ToInt64(value, CultureInfo.InvariantCulture));
                case DataType.DataType_Single: return new SingleValue(Convert.ToSingle(value, CultureInfo.InvariantCulture));
                // String and every type not listed above are written as invariant-culture text.
                default: return new StringValue(Convert.ToString(value, CultureInfo.InvariantCulture));
            }
        }

        /// <summary>
        /// Any type widens to String. Otherwise a type widens only to itself or a later type in the
        /// ladder Byte, Int16, Int32, Int64, Single, Double. For example, Int32 to Double gives
        /// indexes 2 and 5, so true; Double to Int32 is false; Boolean is not in the ladder, so its
        /// index is -1 and the result is false.
        /// </summary>
        private static bool Widens(DataType from, DataType to)
        {
            if (to == DataType.DataType_String)
                return true;
            DataType[] order = { DataType.DataType_Byte, DataType.DataType_Int16, DataType.DataType_Int32, DataType.DataType_Int64, DataType.DataType_Single, DataType.DataType_Double };
            int a = Array.IndexOf(order, from), b = Array.IndexOf(order, to);
            return a >= 0 && b >= a;
        }

        /// <summary>
        /// The getter is chosen by the source's own type, so the boxed value matches it before
        /// Value converts it.
        /// </summary>
        private static object Read(IFeatureReader reader, DataPropertyDefinition p)
        {
            switch (p.DataType)
            {
                case DataType.DataType_Boolean: return reader.GetBoolean(p.Name);
                case DataType.DataType_Byte: return reader.GetByte(p.Name);
                case DataType.DataType_DateTime: return reader.GetDateTime(p.Name);
                case DataType.DataType_Decimal:
                case DataType.DataType_Double: return reader.GetDouble(p.Name);
                case DataType.DataType_Int16: return reader.GetInt16(p.Name);
                case DataType.DataType_Int32: return reader.GetInt32(p.Name);
                case DataType.DataType_Int64: return reader.GetInt64(p.Name);
                case DataType.DataType_Single: return reader.GetSingle(p.Name);
                default: return reader.GetString(p.Name);
            }
        }

        /// <summary>
        /// Each ignored error is appended as one line, and the file is created when it does not
        /// exist yet.
        /// </summary>
        private void Log(string line)
        {
            if (!string.IsNullOrEmpty(LogFile))
                File.AppendAllText(LogFile, line + Environment.NewLine);
        }

        /// <summary>
        /// A snapshot of one spatial context, so that a reader consumed once can be searched many
        /// times and passed to the create command.
        /// </summary>
        private class SpatialContextInfo
        {
            public string Name, Description, CoordinateSystem, CoordinateSystemWkt;
            public SpatialContextExtentType ExtentType;
            public byte[] Extent;
            public double XYTolerance, ZTolerance;
        }

        private static List<SpatialContextInfo> Read(ISpatialContextReader reader)
        {
            var list = new List<SpatialContextInfo>();
            // A reader that is not set gives an empty list, which sends TargetContext and
            // CheckCoordinateSystems down their fallback paths.
            if (reader == null)
                return list;
            while (reader.ReadNext())
                list.Add(new SpatialContextInfo
                {
                    Name = reader.GetName(), Description = reader.GetDescription(), CoordinateSystem = reader.GetCoordinateSystem(),
                    CoordinateSystemWkt = reader.GetCoordinateSystemWkt(), ExtentType = reader.GetExtentType(), Extent = reader.GetExtent(),
                    XYTolerance = reader.GetXYTolerance(), ZTolerance = reader.GetZTolerance()
                });
            return list;
        }

        /// <summary>Saves the options, the tessellation tolerance and the mappings.</summary>
        public void WriteXml(string fileName)
        {
            // Options and TransactionSize are written as integers; the tolerance uses "R" so the
            // value round-trips exactly.
            var root = new XElement("BulkCopy",
                new XAttribute("Options", Options),
                new XAttribute("TransactionSize", TransactionSize),
                new XAttribute("TargetTessellationTolerance", TargetTessellationTolerance.ToString("R", CultureInfo.InvariantCulture)));
            foreach (MappingSchema ms in MappingSchemas)
            {
                // Null names are written as empty attributes; ReadXml turns an empty Target back
                // into null.
                var xs = new XElement("MappingSchema", new XAttribute("Source", ms.SourceSchemaName ?? ""), new XAttribute("Target", ms.TargetSchemaName ?? ""));
                foreach (MappingClass mc in ms.MappingClasses)
                {
                    var xc = new XElement("MappingClass", new XAttribute("Source", mc.SourceClassName ?? ""), new XAttribute("Target", mc.TargetClassName ?? ""));
                    foreach (MappingProperty mp in mc.MappingProperties)
                        xc.Add(new XElement("MappingProperty", new XAttribute("Source", mp.SourcePropertyName ?? ""), new XAttribute("Target", mp.TargetPropertyName ?? "")));
                    xs.Add(xc);
                }
                root.Add(xs);
            }
            // Save replaces any existing file of that name.
            new XDocument(root).Save(fileName);
        }

        /// <summary>Reads what WriteXml saved, in place of the current options and mappings.</summary>
        public void ReadXml(string fileName)
        {
            // A missing Options or TransactionSize attribute makes the explicit int conversion
            // throw ArgumentNullException, and a missing tolerance makes double.Parse throw it as
            // well.
            XElement root = XDocument.Load(fileName).Root;
            if (root.Name != "BulkCopy")
                throw new InvalidDataException("Not a bulk copy file: " + fileName);
            Options = (int)root.Attribute("Options");
            TransactionSize = (int)root.Attribute("TransactionSize");
            TargetTessellationTolerance = double.Parse((string)root.Attribute("TargetTessellationTolerance"), CultureInfo.InvariantCulture);
            // Existing mappings are dropped only after the root attributes have been read, so a
            // file rejected at that point leaves the mappings unchanged.
            MappingSchemas.Clear();
            foreach (XElement xs in root.Elements("MappingSchema"))
            {
                // Source names are kept as read, so an empty one stays empty; Target names go
                // through Empty, which Execute's fallbacks treat the same way.
                var ms = new MappingSchema { SourceSchemaName = (string)xs.Attribute("Source"), TargetSchemaName = Empty((string)xs.Attribute("Target")) };
                foreach (XElement xc in xs.Elements("MappingClass"))
                {
                    var mc = new MappingClass { SourceClassName = (string)xc.Attribute("Source"), TargetClassName = Empty((string)xc.Attribute("Target")) };
                    foreach (XElement xp in xc.Elements("MappingProperty"))
                        mc.MappingProperties.Add(new MappingProperty { SourcePropertyName = (string)xp.Attribute("Source"), TargetPropertyName = Empty((string)xp.Attribute("Target")) });
                    ms.MappingClasses.Add(mc);
                }
                MappingSchemas.Add(ms);
            }
        }

        /// <summary>
        /// Turns an empty string into null, so an empty target means the source name is used.
        /// </summary>
        private static string Empty(string text) { return string.IsNullOrEmpty(text) ? null : text; }
    }
}
