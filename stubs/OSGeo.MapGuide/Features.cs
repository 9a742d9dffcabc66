// Stand-in for the map server platform API's feature service: feature sources (FeatureSource
// documents in the resource repository naming a provider and its file) opened through the feature
// data library stand-in; schemas, classes and properties described from it, features selected from
// it, file feature sources created in it.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Connections;
using Fdo = OSGeo.FDO.Schema;

namespace OSGeo.MapGuide
{
    public class MgFeatureSchema : MgNamedSerializable
    {
        private readonly MgClassDefinitionCollection classes = new MgClassDefinitionCollection();

        public MgFeatureSchema() { }
        public MgFeatureSchema(string name, string description) { Name = name; Description = description; }
        public MgFeatureSchema(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public string Name { get; set; }
        public string Description { get; set; }
        public string GetName() { return Name; }
        public void SetName(string name) { Name = name; }
        public string GetDescription() { return Description; }
        public void SetDescription(string description) { Description = description; }
        public MgClassDefinitionCollection GetClasses() { return classes; }
    }

    public class MgFeatureSchemaCollection : MgListCollection<MgFeatureSchema>
    {
        public MgFeatureSchemaCollection() { }
        public MgFeatureSchemaCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    public class MgClassDefinitionCollection : MgListCollection<MgClassDefinition>
    {
    }

    public class MgClassDefinition : MgNamedSerializable
    {
        private readonly MgPropertyDefinitionCollection properties = new MgPropertyDefinitionCollection();
        private readonly MgPropertyDefinitionCollection identityProperties = new MgPropertyDefinitionCollection();

        public MgClassDefinition() { }
        public MgClassDefinition(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public string Name { get; set; }
        public string Description { get; set; }
        public string DefaultGeometryPropertyName { get; set; }
        internal bool Abstract, Computed;
        public bool IsAbstract() { return Abstract; }
        public bool IsComputed() { return Computed; }
        public string GetName() { return Name; }
        public void SetName(string name) { Name = name; }
        public string GetDescription() { return Description; }
        public void SetDescription(string description) { Description = description; }
        public string GetDefaultGeometryPropertyName() { return DefaultGeometryPropertyName; }
        public void SetDefaultGeometryPropertyName(string name) { DefaultGeometryPropertyName = name; }
        public MgPropertyDefinitionCollection GetProperties() { return properties; }
        public MgPropertyDefinitionCollection GetIdentityProperties() { return identityProperties; }
    }

    public class MgPropertyDefinitionCollection : MgListCollection<MgPropertyDefinition>
    {
        public MgPropertyDefinition this[string name] { get { return items.Find(p => p.Name == name); } }
        public bool Contains(string name) { return this[name] != null; }
        public MgPropertyDefinition GetItem(string name) { return this[name]; }
    }

    public class MgFeaturePropertyType
    {
        public const int DataProperty = 100;
        public const int ObjectProperty = 101;
        public const int GeometricProperty = 102;
        public const int AssociationProperty = 103;
        public const int RasterProperty = 104;
    }

    public class MgPropertyType
    {
        public const int Null = 0;
        public const int Boolean = 1;
        public const int Byte = 2;
        public const int DateTime = 3;
        public const int Single = 4;
        public const int Double = 5;
        public const int Int16 = 6;
        public const int Int32 = 7;
        public const int Int64 = 8;
        public const int String = 9;
        public const int Blob = 10;
        public const int Clob = 11;
        public const int Feature = 12;
        public const int Geometry = 13;
        public const int Raster = 14;
        public const int Decimal = 15;
    }

    public partial class MgFeatureGeometricType
    {
        public const int Point = 1;
        public const int Curve = 2;
        public const int Surface = 4;
        public const int Solid = 8;
    }

    public abstract class MgPropertyDefinition : MgNamedSerializable
    {
        protected MgPropertyDefinition(string name, int propertyType) { Name = name; PropertyType = (short)propertyType; }
        public string Name { get; set; }
        public string Description { get; set; }
        public short PropertyType { get; private set; }
        public string GetName() { return Name; }
        public string GetDescription() { return Description; }
        public void SetDescription(string description) { Description = description; }
        public short GetPropertyType() { return PropertyType; }
    }

    public partial class MgDataPropertyDefinition : MgPropertyDefinition
    {
        public MgDataPropertyDefinition(string name) : base(name, MgFeaturePropertyType.DataProperty) { DataType = MgPropertyType.String; Nullable = true; }
        public int DataType { get; set; }
        public int Length { get; set; }
        public bool Nullable { get; set; }
        public bool ReadOnly { get; set; }
        public bool Autogenerated { get; set; }
        public string DefaultValue { get; set; }
        public int Precision { get; set; }
        public int Scale { get; set; }
        public int GetDataType() { return DataType; }
        public void SetDataType(int dataType) { DataType = dataType; }
        public int GetLength() { return Length; }
        public void SetLength(int length) { Length = length; }
        public bool GetNullable() { return Nullable; }
        public void SetNullable(bool nullable) { Nullable = nullable; }
        public bool IsAutoGenerated() { return Autogenerated; }
        public void SetAutoGeneration(bool autogenerated) { Autogenerated = autogenerated; }
    }

    public partial class MgGeometricPropertyDefinition : MgPropertyDefinition
    {
        public MgGeometricPropertyDefinition(string name) : base(name, MgFeaturePropertyType.GeometricProperty) { GeometryTypes = 15; }
        public int GeometryTypes { get; set; }
        public string SpatialContextAssociation { get; set; }
        public bool HasElevation { get; set; }
        public bool HasMeasure { get; set; }
        public int GetGeometryTypes() { return GeometryTypes; }
        public void SetGeometryTypes(int types) { GeometryTypes = types; }
        public string GetSpatialContextAssociation() { return SpatialContextAssociation; }
        public void SetSpatialContextAssociation(string name) { SpatialContextAssociation = name; }
    }

    public class MgObjectPropertyDefinition : MgPropertyDefinition
    {
        public MgObjectPropertyDefinition(string name) : base(name, MgFeaturePropertyType.ObjectProperty) { }
    }

    public class MgRasterPropertyDefinition : MgPropertyDefinition
    {
        public MgRasterPropertyDefinition(string name) : base(name, MgFeaturePropertyType.RasterProperty) { }
        public string SpatialContextAssociation { get; set; }
    }

    /// <summary>What a feature source is made with.</summary>
    public abstract class MgFeatureSourceParams : MgNamedSerializable
    {
    }

    /// <summary>A file feature source: provider, spatial context (name and coordinate system WKT),
    /// schema and the file.</summary>
    public class MgFileFeatureSourceParams : MgFeatureSourceParams
    {
        public MgFileFeatureSourceParams(string providerName, string spatialContextName, string srsWkt, MgFeatureSchema featureSchema)
        {
            ProviderName = providerName;
            SpatialContextName = spatialContextName;
            CoordinateSystemWkt = srsWkt;
            FeatureSchema = featureSchema;
            SpatialContextDescription = string.Empty;
            XYTolerance = ZTolerance = 0.0001;
        }

        public string ProviderName { get; set; }
        public string FileName { get; set; }
        public string SpatialContextName { get; set; }
        public string SpatialContextDescription { get; set; }
        public string CoordinateSystemWkt { get; set; }
        public double XYTolerance { get; set; }
        public double ZTolerance { get; set; }
        public MgFeatureSchema FeatureSchema { get; set; }
    }

    public partial class MgFeatureQueryOptions : MgGuardDisposable
    {
        private readonly MgStringCollection properties = new MgStringCollection();
        public MgFeatureQueryOptions() { }
        public MgFeatureQueryOptions(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        private string filter;
        internal string Filter { get { return WithSpatialFilter(filter); } }
        public void SetFilter(string filter) { this.filter = filter; }
        public void AddFeatureProperty(string propertyName) { properties.Add(propertyName); }
        internal MgStringCollection Properties { get { return properties; } }
    }

    public class MgFeatureAggregateOptions : MgFeatureQueryOptions
    {
        public MgFeatureAggregateOptions() { }
        public MgFeatureAggregateOptions(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    /// <summary>Rows of a select: read one at a time, values by property name.</summary>
    public partial class MgFeatureReader : MgGuardDisposable
    {
        private IFeatureReader reader;
        private readonly Queue<IFeatureReader> following = new Queue<IFeatureReader>();
        private readonly IConnection connection;
        private readonly MgClassDefinition classDefinition;

        public MgFeatureReader(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        internal MgFeatureReader(IConnection connection, IFeatureReader reader, MgClassDefinition classDefinition)
        {
            this.connection = connection;
            this.reader = reader;
            this.classDefinition = classDefinition;
        }

        /// <summary>The features of several readers, one reader after the other (the rows of an insert).</summary>
        internal MgFeatureReader(IEnumerable<IFeatureReader> readers) : this(null, null, null)
        {
            foreach (IFeatureReader r in readers)
                following.Enqueue(r);
        }

        public virtual bool ReadNext()
        {
            while (reader == null || !reader.ReadNext())
            {
                if (following.Count == 0) return false;
                if (reader != null) reader.Close();
                reader = following.Dequeue();
            }
            return true;
        }
        public virtual MgClassDefinition GetClassDefinition() { return classDefinition; }
        public virtual bool IsNull(string propertyName) { return reader.IsNull(propertyName); }
        public virtual string GetString(string propertyName) { return reader.GetString(propertyName); }
        public virtual bool GetBoolean(string propertyName) { return reader.GetBoolean(propertyName); }
        public virtual double GetDouble(string propertyName) { return reader.GetDouble(propertyName); }
        public virtual short GetInt16(string propertyName) { return reader.GetInt16(propertyName); }
        public virtual int GetInt32(string propertyName) { return reader.GetInt32(propertyName); }
        public virtual long GetInt64(string propertyName) { return reader.GetInt64(propertyName); }
        public virtual MgByteReader GetGeometry(string propertyName) { return new MgByteReader(reader.GetGeometry(propertyName), MgMimeType.Agf); }
        public virtual byte GetByte(string propertyName) { return reader.GetByte(propertyName); }
        public virtual float GetSingle(string propertyName) { return reader.GetSingle(propertyName); }
        public virtual MgDateTime GetDateTime(string propertyName) { return new MgDateTime(reader.GetDateTime(propertyName)); }
        public virtual int GetPropertyCount() { return classDefinition.GetProperties().Count; }
        public virtual string GetPropertyName(int index) { return classDefinition.GetProperties()[index].Name; }

        /// <summary>The value type (MgPropertyType) of a property of the class read.</summary>
        public virtual int GetPropertyType(string propertyName)
        {
            MgPropertyDefinition property = classDefinition.GetProperties()[propertyName];
            if (property is MgDataPropertyDefinition) return ((MgDataPropertyDefinition)property).DataType;
            if (property is MgGeometricPropertyDefinition) return MgPropertyType.Geometry;
            if (property is MgRasterPropertyDefinition) return MgPropertyType.Raster;
            return MgPropertyType.Feature;
        }

        // The feature data stand-in keeps no large-object values and no object properties.
        public virtual MgByteReader GetBLOB(string propertyName) { throw new NotSupportedException(); }
        public virtual MgByteReader GetCLOB(string propertyName) { throw new NotSupportedException(); }
        public virtual MgFeatureReader GetFeatureObject(string propertyName) { throw new NotSupportedException(); }

        public virtual void Close()
        {
            if (reader != null) reader.Close();
            while (following.Count > 0) following.Dequeue().Close();
            if (connection != null) connection.Close();
        }
    }

    public abstract class MgDataReader : MgGuardDisposable
    {
        protected MgDataReader(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    public abstract class MgLongTransactionReader : MgGuardDisposable
    {
        protected MgLongTransactionReader(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    /// <summary>The spatial contexts of a feature source, one at a time.</summary>
    public partial class MgSpatialContextReader : MgGuardDisposable
    {
        private readonly List<string[]> contexts = new List<string[]>();
        private int index = -1;

        public MgSpatialContextReader(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        internal MgSpatialContextReader(ISpatialContextReader reader)
        {
            while (reader.ReadNext())
            {
                contexts.Add(new[] { reader.GetName(), reader.GetCoordinateSystem(), reader.GetCoordinateSystemWkt() });
                tolerances.Add(reader.GetXYTolerance());
                Keep(reader);
            }
            reader.Close();
        }

        public bool ReadNext() { return ++index < contexts.Count; }
        public string GetName() { return contexts[index][0]; }
        public string GetCoordinateSystem() { return contexts[index][1]; }
        public string GetCoordinateSystemWkt() { return contexts[index][2]; }
        public string Name { get { return GetName(); } }
        public string CoordinateSystemWkt { get { return GetCoordinateSystemWkt(); } }
        /// <summary>
        /// Close does nothing in this stub, because the constructor already copied every context
        /// and closed the provider's reader; MapGuide's Close releases the reader it holds.
        /// </summary>
        public void Close() { }
    }

    /// <summary>The feature service. Its members open the feature source's provider connection
    /// through the feature data library stand-in.</summary>
    public partial class MgFeatureService : MgService
    {
        protected MgFeatureService(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected internal MgFeatureService() { }

        private static readonly MgResourceService Resources = new MgResourceService();

        /// <summary>Opens the connection a FeatureSource document describes: its Provider and each
        /// Parameter (Name, Value) as a connection property; where it names a ConfigurationDocument,
        /// the source's data "config.xml" (where its callers attach it) as the configuration.</summary>
        internal static IConnection Connect(MgResourceIdentifier resource)
        {
            XElement root = XDocument.Parse(Resources.GetResourceContent(resource).ToString()).Root;
            IConnection connection = FeatureAccessManager.GetConnectionManager().CreateConnection(root.Element("Provider").Value);
            // Parameter values reach the provider exactly as written. This stub does not replace
            // %MG_DATA_FILE_PATH% or MapGuide's other data path tags, which MapGuide's server
            // resolves to the resource's data folder before it connects.
            connection.ConnectionString = string.Join(";", root.Elements("Parameter")
                .Select(p => p.Element("Name").Value + "=" + p.Element("Value").Value));
            if (!string.IsNullOrEmpty((string)root.Element("ConfigurationDocument")) && Resources.EnumerateResourceData(resource).ToString().Contains("<Name>config.xml</Name>"))
            {
                byte[] configuration = Resources.GetResourceData(resource, "config.xml").Bytes;
                connection.Configuration = new OSGeo.FDO.Common.Io.IoMemoryStream();
                connection.Configuration.Write(configuration, (uint)configuration.Length);
            }
            connection.Open();
            return connection;
        }

        private static Fdo.FeatureSchemaCollection Describe(IConnection connection, string schemaName)
        {
            using (var describe = (IDescribeSchema)connection.CreateCommand(CommandType.CommandType_DescribeSchema))
            {
                if (!string.IsNullOrEmpty(schemaName))
                    describe.SchemaName = schemaName;
                return describe.Execute();
            }
        }

        public virtual MgFeatureSchemaCollection DescribeSchema(MgResourceIdentifier resource, string schemaName)
        {
            return DescribeSchema(resource, schemaName, null);
        }

        public virtual MgFeatureSchemaCollection DescribeSchema(MgResourceIdentifier resource, string schemaName, MgStringCollection classNames)
        {
            var result = new MgFeatureSchemaCollection();
            using (IConnection connection = Connect(resource))
                foreach (Fdo.FeatureSchema schema in Describe(connection, schemaName))
                {
                    if (!string.IsNullOrEmpty(schemaName) && schema.Name != schemaName)
                        continue;
                    var mgSchema = new MgFeatureSchema(schema.Name, schema.Description);
                    foreach (Fdo.ClassDefinition cls in schema.Classes)
                        if (classNames == null || classNames.Count == 0 || classNames.Contains(cls.Name))
                            mgSchema.GetClasses().Add(SchemaConversion.ToMg(cls));
                    foreach (Fdo.ClassDefinition cls in ExtensionClasses(resource, schema))
                        if (classNames == null || classNames.Count == 0 || classNames.Contains(cls.Name))
                            mgSchema.GetClasses().Add(SchemaConversion.ToMg(cls));
                    result.Add(mgSchema);
                }
            return result;
        }

        public virtual MgStringCollection GetSchemas(MgResourceIdentifier resource)
        {
            var names = new MgStringCollection();
            using (IConnection connection = Connect(resource))
                foreach (Fdo.FeatureSchema schema in Describe(connection, null))
                    names.Add(schema.Name);
            return names;
        }

        /// <summary>The names of the classes of one schema, or of all, as the callers read them: within their schema.</summary>
        public virtual MgStringCollection GetClasses(MgResourceIdentifier resource, string schemaName)
        {
            var names = new MgStringCollection();
            foreach (MgFeatureSchema schema in DescribeSchema(resource, schemaName))
                foreach (MgClassDefinition cls in schema.GetClasses())
                    names.Add(cls.Name);
            return names;
        }

        /// <summary>The class of that name; also by its qualified name (schema:class).</summary>
        public virtual MgClassDefinition GetClassDefinition(MgResourceIdentifier resource, string schemaName, string className)
        {
            foreach (MgFeatureSchema schema in DescribeSchema(resource, schemaName))
                foreach (MgClassDefinition cls in schema.GetClasses())
                    if (cls.Name == className || schema.Name + ":" + cls.Name == className)
                        return cls;
            throw new MgClassNotFoundException(schemaName + ":" + className);
        }

        public virtual MgSpatialContextReader GetSpatialContexts(MgResourceIdentifier resource, bool bActiveOnly)
        {
            using (IConnection connection = Connect(resource))
            using (var get = (IGetSpatialContexts)connection.CreateCommand(CommandType.CommandType_GetSpatialContexts))
            {
                get.ActiveOnly = bActiveOnly;
                return new MgSpatialContextReader(get.Execute());
            }
        }

        public virtual MgFeatureReader SelectFeatures(MgResourceIdentifier resource, string className, MgFeatureQueryOptions options)
        {
            MgFeatureReader extension = SelectExtension(resource, className, options);
            if (extension != null)
                return extension;
            IConnection connection = Connect(resource);
            var select = (ISelect)connection.CreateCommand(CommandType.CommandType_Select);
            select.SetFeatureClassName(className);
            if (options != null && !string.IsNullOrEmpty(options.Filter))
                select.SetFilter(options.Filter);
            if (options != null)
                foreach (string property in options.Properties)
                    select.PropertyNames.Add(new OSGeo.FDO.Expression.Identifier(property));
            IFeatureReader reader = select.Execute();
            return new MgFeatureReader(connection, reader, SchemaConversion.ToMg(reader.GetClassDefinition()));
        }

        public virtual bool TestConnection(MgResourceIdentifier resource)
        {
            try
            {
                using (Connect(resource))
                    return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>Makes the file data store, its spatial context and schema, and puts the
        /// FeatureSource document naming provider and file into the repository.</summary>
        public virtual void CreateFeatureSource(MgResourceIdentifier resource, MgFeatureSourceParams sourceParams)
        {
            var file = sourceParams as MgFileFeatureSourceParams;
            var sdf = sourceParams as MgCreateSdfParams;
            if (sdf != null)
                file = new MgFileFeatureSourceParams("OSGeo.SDF", sdf.SpatialContextName, sdf.SrsWkt, sdf.FeatureSchema)
                {
                    // The server keeps a session's SDF file with the session's resources.
                    FileName = System.IO.Path.Combine(System.IO.Directory.CreateDirectory(System.IO.Path.Combine(MgResourceService.SessionFolder, "data")).FullName,
                        Uri.EscapeDataString(resource.ToString()) + ".sdf")
                };
            // Made again under a name the session holds (one per map), the feature source is replaced.
            if (sdf != null)
                System.IO.File.Delete(file.FileName);
            if (file == null)
                throw new NotSupportedException("The stand-in creates file feature sources only.");
            IConnection connection = FeatureAccessManager.GetConnectionManager().CreateConnection(file.ProviderName);
            bool shp = file.ProviderName.StartsWith("OSGeo.SHP", StringComparison.OrdinalIgnoreCase);
            // The shape file provider keeps its files in a folder: a .shp file name stands for its folder.
            string parameter = shp ? "DefaultFileLocation" : "File";
            string location = shp && System.IO.Path.HasExtension(file.FileName) ? System.IO.Path.GetDirectoryName(file.FileName) : file.FileName;
            using (connection)
            {
                if (shp)
                    System.IO.Directory.CreateDirectory(location);
                else
                    using (var create = (ICreateDataStore)connection.CreateCommand(CommandType.CommandType_CreateDataStore))
                    {
                        create.DataStoreProperties.SetProperty("File", location);
                        create.Execute();
                    }
                connection.ConnectionString = parameter + "=" + location;
                connection.Open();
                using (var context = (ICreateSpatialContext)connection.CreateCommand(CommandType.CommandType_CreateSpatialContext))
                {
                    context.Name = file.SpatialContextName;
                    context.Description = file.SpatialContextDescription;
                    context.CoordinateSystemWkt = file.CoordinateSystemWkt;
                    context.XYTolerance = file.XYTolerance;
                    context.ZTolerance = file.ZTolerance;
                    context.Execute();
                }
                if (file.FeatureSchema != null)
                    using (var apply = (IApplySchema)connection.CreateCommand(CommandType.CommandType_ApplySchema))
                    {
                        apply.FeatureSchema = SchemaConversion.ToFdo(file.FeatureSchema);
                        apply.Execute();
                    }
                connection.Close();
            }
            // The document names the data file by its full path on disk. MapGuide instead keeps a
            // created SDF file as the feature source's resource data and names it through
            // %MG_DATA_FILE_PATH%.
            var document = new XElement("FeatureSource",
                new XElement("Provider", file.ProviderName),
                new XElement("Parameter", new XElement("Name", parameter), new XElement("Value", location)));
            Resources.SetResource(resource, new MgByteReader(new XDocument(document).ToString(), MgMimeType.Xml), null);
        }

        /// <summary>Runs a batch's inserts, updates and deletes on the feature source; the result holds, named by
        /// the command's index, the reader of an insert's inserted features, else the count of features changed.</summary>
        public virtual MgPropertyCollection UpdateFeatures(MgResourceIdentifier resource, MgFeatureCommandCollection commands, bool useTransaction)
        {
            var result = new MgPropertyCollection();
            // useTransaction is never read, so the batch runs command by command on one connection
            // with no transaction begun. MapGuide, with useTransaction true, runs the whole batch
            // in a transaction.
            using (IConnection connection = Connect(resource))
                for (int i = 0; i < commands.Count; i++)
                {
                    int count = 0;
                    var insert = commands[i] as MgInsertFeatures;
                    var update = commands[i] as MgUpdateFeatures;
                    var delete = commands[i] as MgDeleteFeatures;
                    string name = i.ToString(System.Globalization.CultureInfo.InvariantCulture);
                    if (insert != null)
                    {
                        var inserted = new List<IFeatureReader>();
                        foreach (MgPropertyCollection row in insert.PropertyValues)
                            using (var command = (IInsert)connection.CreateCommand(CommandType.CommandType_Insert))
                            {
                                command.SetFeatureClassName(insert.FeatureClassName);
                                foreach (MgProperty property in row)
                                    command.PropertyValues.Add(new PropertyValue(property.GetName(), MgFeatureSourceConnection.Value(property)));
                                inserted.Add(command.Execute());
                            }
                        result.Add(new MgFeatureProperty(name, new MgFeatureReader(inserted)));
                        continue;
                    }
                    else if (update != null)
                        using (var command = (IUpdate)connection.CreateCommand(CommandType.CommandType_Update))
                        {
                            command.SetFeatureClassName(update.FeatureClassName);
                            if (!string.IsNullOrEmpty(update.FilterText))
                                command.SetFilter(update.FilterText);
                            foreach (MgProperty property in update.PropertyValues)
                                command.PropertyValues.Add(new PropertyValue(property.GetName(), MgFeatureSourceConnection.Value(property)));
                            count = command.Execute();
                        }
                    else if (delete != null)
                        using (var command = (IDelete)connection.CreateCommand(CommandType.CommandType_Delete))
                        {
                            command.SetFeatureClassName(delete.FeatureClassName);
                            if (!string.IsNullOrEmpty(delete.FilterText))
                                command.SetFilter(delete.FilterText);
                            count = command.Execute();
                        }
                    else
                        throw new NotSupportedException(commands[i].GetType().Name);
                    result.Add(new MgInt32Property(name, count));
                }
            return result;
        }

        // Members of the platform's server the map add-on's service implements itself; the stand-in
        // does not answer them.
        public virtual MgByteReader GetFeatureProviders() { throw new NotSupportedException(); }
        public virtual MgStringCollection GetConnectionPropertyValues(string providerName, string propertyName, string partialConnString) { throw new NotSupportedException(); }
        public virtual bool TestConnection(string providerName, string connectionString) { throw new NotSupportedException(); }
        public virtual MgByteReader GetCapabilities(string providerName) { throw new NotSupportedException(); }
        public virtual MgByteReader GetCapabilities(string providerName, string connectionString) { throw new NotSupportedException(); }
        public virtual string DescribeSchemaAsXml(MgResourceIdentifier resource, string schemaName) { throw new NotSupportedException(); }
        public virtual string DescribeSchemaAsXml(MgResourceIdentifier resource, string schemaName, MgStringCollection classNames) { throw new NotSupportedException(); }
        public virtual string SchemaToXml(MgFeatureSchemaCollection schema) { throw new NotSupportedException(); }
        public virtual MgFeatureSchemaCollection XmlToSchema(string xml) { throw new NotSupportedException(); }
        public virtual void ApplySchema(MgResourceIdentifier resource, MgFeatureSchema schema) { throw new NotSupportedException(); }
        public virtual MgDataReader SelectAggregate(MgResourceIdentifier resource, string className, MgFeatureAggregateOptions option) { throw new NotSupportedException(); }
        public virtual MgPropertyCollection UpdateFeatures(MgResourceIdentifier resource, MgFeatureCommandCollection commands, MgTransaction transaction) { throw new NotSupportedException(); }
        public virtual MgTransaction BeginTransaction(MgResourceIdentifier resource) { throw new NotSupportedException(); }
        public virtual MgSqlDataReader ExecuteSqlQuery(MgResourceIdentifier resource, string sqlStatement) { throw new NotSupportedException(); }
        public virtual MgSqlDataReader ExecuteSqlQuery(MgResourceIdentifier resource, string sqlStatement, MgParameterCollection parameters, MgTransaction transaction) { throw new NotSupportedException(); }
        public virtual int ExecuteSqlNonQuery(MgResourceIdentifier resource, string sqlNonSelectStatement) { throw new NotSupportedException(); }
        public virtual int ExecuteSqlNonQuery(MgResourceIdentifier resource, string sqlNonSelectStatement, MgParameterCollection parameters, MgTransaction transaction) { throw new NotSupportedException(); }
        public virtual MgLongTransactionReader GetLongTransactions(MgResourceIdentifier resource, bool bActiveOnly) { throw new NotSupportedException(); }
        public virtual bool SetLongTransaction(MgResourceIdentifier featureSourceId, string longTransactionName) { throw new NotSupportedException(); }
        public virtual MgByteReader DescribeWfsFeatureType(MgResourceIdentifier featureSourceId, MgStringCollection featureClasses) { throw new NotSupportedException(); }
        public virtual MgByteReader DescribeWfsFeatureType(MgResourceIdentifier featureSourceId, MgStringCollection featureClasses, string namespacePrefix, string namespaceUrl) { throw new NotSupportedException(); }
        public virtual MgByteReader GetWfsFeature(MgResourceIdentifier featureSourceId, string featureClass, MgStringCollection requiredProperties, string srs, string filter, int maxFeatures) { throw new NotSupportedException(); }
        public virtual MgByteReader GetWfsFeature(MgResourceIdentifier featureSourceId, string featureClass, MgStringCollection requiredProperties, string srs, string filter, int maxFeatures, string wfsVersion, string outputFormat, string sortCriteria, string namespacePrefix, string namespaceUrl) { throw new NotSupportedException(); }
        public virtual MgByteReader EnumerateDataStores(string providerName, string partialConnString) { throw new NotSupportedException(); }
        public virtual MgByteReader GetSchemaMapping(string providerName, string partialConnString) { throw new NotSupportedException(); }
        public virtual MgFeatureReader SelectFeatures(MgResourceIdentifier resource, string className, MgFeatureQueryOptions options, string coordinateSystem) { throw new NotSupportedException(); }
        public virtual MgFeatureReader GetLockedFeatures(MgResourceIdentifier resource, string className, MgFeatureQueryOptions options) { throw new NotSupportedException(); }
    }

    public class MgClassNotFoundException : MgException
    {
        public MgClassNotFoundException(string name) : base("Class not found: " + name) { }
    }

    /// <summary>Schema classes between the platform's form and the feature data library's.</summary>
    internal static class SchemaConversion
    {
        private static readonly int[] DataTypes =
        {
            MgPropertyType.Boolean, MgPropertyType.Byte, MgPropertyType.DateTime, MgPropertyType.Decimal, MgPropertyType.Double,
            MgPropertyType.Int16, MgPropertyType.Int32, MgPropertyType.Int64, MgPropertyType.Single, MgPropertyType.String,
            MgPropertyType.Blob, MgPropertyType.Clob
        };

        internal static MgClassDefinition ToMg(Fdo.ClassDefinition cls)
        {
            var result = new MgClassDefinition { Name = cls.Name, Description = cls.Description, Abstract = cls.IsAbstract, Computed = cls.IsComputed };
            foreach (Fdo.PropertyDefinition property in cls.Properties)
            {
                var data = property as Fdo.DataPropertyDefinition;
                var geometry = property as Fdo.GeometricPropertyDefinition;
                var raster = property as Fdo.RasterPropertyDefinition;
                MgPropertyDefinition mg;
                if (data != null)
                    mg = new MgDataPropertyDefinition(data.Name)
                    {
                        DataType = DataTypes[(int)data.DataType], Length = data.Length, Nullable = data.Nullable,
                        ReadOnly = data.ReadOnly, Autogenerated = data.IsAutoGenerated,
                        DefaultValue = data.DefaultValue, Precision = data.Precision, Scale = data.Scale
                    };
                else if (geometry != null)
                    mg = new MgGeometricPropertyDefinition(geometry.Name)
                    {
                        GeometryTypes = geometry.GeometryTypes, SpatialContextAssociation = geometry.SpatialContextAssociation,
                        HasElevation = geometry.HasElevation, HasMeasure = geometry.HasMeasure
                    };
                else if (raster != null)
                    mg = new MgRasterPropertyDefinition(raster.Name) { SpatialContextAssociation = raster.SpatialContextAssociation };
                else
                    continue;
                // Properties of any other kind, such as object properties, were passed over by the
                // continue above and are missing from the converted class, while MapGuide's
                // DescribeSchema keeps object properties.
                mg.Description = property.Description;
                result.GetProperties().Add(mg);
                if (cls.IdentityProperties.Contains(property.Name))
                    result.GetIdentityProperties().Add(mg);
            }
            var feature = cls as Fdo.FeatureClass;
            if (feature != null && feature.GeometryProperty != null)
                result.DefaultGeometryPropertyName = feature.GeometryProperty.Name;
            return result;
        }

        internal static Fdo.FeatureSchema ToFdo(MgFeatureSchema schema)
        {
            var result = new Fdo.FeatureSchema(schema.Name, schema.Description);
            foreach (MgClassDefinition cls in schema.GetClasses())
            {
                Fdo.ClassDefinition fdoClass = string.IsNullOrEmpty(cls.DefaultGeometryPropertyName)
                    ? (Fdo.ClassDefinition)new Fdo.Class(cls.Name, cls.Description)
                    : new Fdo.FeatureClass(cls.Name, cls.Description);
                foreach (MgPropertyDefinition property in cls.GetProperties())
                {
                    var data = property as MgDataPropertyDefinition;
                    var geometry = property as MgGeometricPropertyDefinition;
                    if (data != null)
                    {
                        var fdoData = new Fdo.DataPropertyDefinition(data.Name, data.Description)
                        {
                            DataType = (Fdo.DataType)Array.IndexOf(DataTypes, data.DataType), Length = data.Length,
                            Nullable = data.Nullable, ReadOnly = data.ReadOnly, IsAutoGenerated = data.Autogenerated
                        };
                        fdoClass.Properties.Add(fdoData);
                        if (cls.GetIdentityProperties().Contains(data))
                            fdoClass.IdentityProperties.Add(fdoData);
                    }
                    else if (geometry != null)
                    {
                        var fdoGeometry = new Fdo.GeometricPropertyDefinition(geometry.Name, geometry.Description)
                        {
                            GeometryTypes = geometry.GeometryTypes, SpatialContextAssociation = geometry.SpatialContextAssociation
                        };
                        fdoClass.Properties.Add(fdoGeometry);
                        if (geometry.Name == cls.DefaultGeometryPropertyName)
                            ((Fdo.FeatureClass)fdoClass).GeometryProperty = fdoGeometry;
                    }
                }
                result.Classes.Add(fdoClass);
            }
            return result;
        }
    }
}
