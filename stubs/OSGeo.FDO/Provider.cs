// Stand-in for the feature data access library's file providers (SDF, SHP, SQLite; the raster provider's
// store is read in Raster.cs): one in-memory provider that keeps schemas, spatial contexts and features
// and saves them, as XML of its own, in the file (or, for SHP, the folder) its connection string names.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Parsing;
using OSGeo.FDO.Schema;

// The map server stand-in serves feature source extensions from the provider's rows, classes and evaluator.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("OSGeo.MapGuide")]

namespace OSGeo.FDO.Connections
{
    /// <summary>The provider's connection.</summary>
    public partial class IConnectionImp : IConnection, IConnectionInfo
    {
        private readonly Provider provider;
        private readonly PropertyDictionary properties;
        private ConnectionState state = ConnectionState.ConnectionState_Closed;
        internal Store Store;

        internal IConnectionImp(Provider provider)
        {
            this.provider = provider;
            // The library's SHP provider also takes a TemporaryFileLocation property, which this
            // stub does not list.
            properties = IsShp ? new PropertyDictionary("DefaultFileLocation") : IsRenritor ? new PropertyDictionary("Service", "DataStore", "File") : IsRaster ? new PropertyDictionary("DefaultRasterFileLocation") : new PropertyDictionary("File", "ReadOnly");
        }

        /// <summary>
        /// Wraps a connection handed over by address: the address is a GCHandle of a connection of
        /// this library, whose provider and connection string the new connection takes.
        /// </summary>
        public IConnectionImp(IntPtr unmanagedPointer, bool autoDelete)
        {
            // The library's wrapper takes a pointer to a native connection object and uses
            // autoDelete to decide whether disposing releases it. Here the pointer must be a
            // GCHandle address of a connection of this stub, autoDelete is ignored, and the new
            // connection opens its own store if the other one was open.
            var other = (IConnectionImp)GCHandle.FromIntPtr(unmanagedPointer).Target;
            provider = other.provider;
            properties = new PropertyDictionary(other.properties.PropertyNames);
            properties.Text = other.properties.Text;
            if (other.state == ConnectionState.ConnectionState_Open) Open();
        }

        private bool IsShp { get { return provider.Name.StartsWith("OSGeo.SHP", StringComparison.OrdinalIgnoreCase); } }

        public string ConnectionString { get { return properties.Text; } set { properties.Text = value; } }
        public IConnectionInfo ConnectionInfo { get { return this; } }
        public ConnectionState ConnectionState { get { return state; } }
        public string ProviderName { get { return provider.Name; } }
        public string ProviderDisplayName { get { return provider.DisplayName; } }
        public IConnectionPropertyDictionary ConnectionProperties { get { return properties; } }

        internal bool ReadOnly { get { return IsRenritor || string.Equals(properties.GetProperty("ReadOnly"), "TRUE", StringComparison.OrdinalIgnoreCase); } }

        /// <summary>The file the data live in: File=..., or DefaultFileLocation=folder for SHP.</summary>
        internal static string StorePath(IConnectionPropertyDictionary props)
        {
            string file = props.GetProperty("File");
            if (!string.IsNullOrEmpty(file)) return Path.GetFullPath(file);
            string folder = props.GetProperty("DefaultFileLocation");
            if (!string.IsNullOrEmpty(folder)) return Path.Combine(Path.GetFullPath(folder), "fdostore.xml");
            return null;
        }

        public ConnectionState Open()
        {
            if (IsRaster)
            {
                Store = Store.OfRasters(properties.GetProperty("DefaultRasterFileLocation"), Configuration);
                return state = ConnectionState.ConnectionState_Open;
            }
            if (IsRenritor)
            {
                Store = Store.OfDocument(properties.GetProperty("Service"), properties.GetProperty("DataStore"), properties.GetProperty("File"));
                return state = ConnectionState.ConnectionState_Open;
            }
            string path = StorePath(properties);
            if (path == null) throw new Exception("Connection property 'File' is required.");
            string folder = properties.GetProperty("DefaultFileLocation");
            if (!File.Exists(path) && !(IsShp && Directory.Exists(folder)))
                throw new Exception("File '" + path + "' does not exist.");
            Store = Store.Open(path);
            state = ConnectionState.ConnectionState_Open;
            return state;
        }

        public void Close() { Store = null; state = ConnectionState.ConnectionState_Closed; }
        public void Dispose() { Close(); }

        public ICommand CreateCommand(CommandType commandType)
        {
            if (commandType == CommandType.CommandType_CreateDataStore) return new CreateDataStoreCommand(this);
            if (state != ConnectionState.ConnectionState_Open) throw new Exception("Connection is not open.");
            switch (commandType)
            {
                case CommandType.CommandType_DescribeSchema: return new DescribeSchemaCommand(this);
                case CommandType.CommandType_ApplySchema: return new ApplySchemaCommand(this);
                case CommandType.CommandType_Select: return new SelectCommand(this);
                case CommandType.CommandType_Insert: return new InsertCommand(this);
                case CommandType.CommandType_Update: return new UpdateCommand(this);
                case CommandType.CommandType_Delete: return new DeleteCommand(this);
                case CommandType.CommandType_CreateSpatialContext: return new CreateSpatialContextCommand(this);
                case CommandType.CommandType_GetSpatialContexts: return new GetSpatialContextsCommand(this);
            }
            // Every command type not listed above throws here, while the library's SDF and SQLite
            // providers also offer commands such as SelectAggregates and DestroySchema.
            throw new Exception("Command " + commandType + " is not supported by provider " + provider.Name + ".");
        }

        internal void CheckWritable() { if (ReadOnly) throw new Exception("The connection is read-only."); }
    }

    internal class SpatialContextData
    {
        public string Name, Description, CoordinateSystem, CoordinateSystemWkt;
        public SpatialContextExtentType ExtentType;
        public byte[] Extent;
        public double XYTolerance, ZTolerance;
    }

    /// <summary>One data file's content: schemas, spatial contexts and the features of each class.</summary>
    internal partial class Store
    {
        private static readonly Dictionary<string, Store> open = new Dictionary<string, Store>(StringComparer.OrdinalIgnoreCase);

        public readonly string Path;
        private DateTime stamp;
        public FeatureSchemaCollection Schemas = new FeatureSchemaCollection(null);
        public List<SpatialContextData> Contexts = new List<SpatialContextData>();
        public Dictionary<string, List<Dictionary<string, object>>> Rows = new Dictionary<string, List<Dictionary<string, object>>>();

        private Store(string path) { Path = path; }

        /// <summary>Connections to one file share its content while the file is unchanged on disk.</summary>
        public static Store Open(string path)
        {
            lock (open)
            {
                DateTime t = File.Exists(path) ? File.GetLastWriteTimeUtc(path) : DateTime.MinValue;
                if (open.TryGetValue(path, out var s) && s.stamp == t) return s;
                s = new Store(path);
                if (File.Exists(path) && new FileInfo(path).Length > 0) s.Load(XDocument.Load(path).Root);
                s.stamp = t;
                open[path] = s;
                return s;
            }
        }

        public static void Create(string path)
        {
            if (File.Exists(path)) throw new Exception("File '" + path + "' already exists.");
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path));
            new Store(path).Save();
        }

        public ClassDefinition FindClass(string name)
        {
            if (name == null) return null;
            int colon = name.IndexOf(':');
            string schema = colon < 0 ? null : name.Substring(0, colon), cls = colon < 0 ? name : name.Substring(colon + 1);
            foreach (var s in Schemas)
            {
                if (schema != null && s.Name != schema) continue;
                var c = s.Classes[cls] ?? (Tables.TryGetValue(s.Name + ":" + cls, out var t) ? t : null);
                if (c != null) return c;
            }
            return null;
        }

        public List<Dictionary<string, object>> RowsOf(ClassDefinition c)
        {
            string key = c.QualifiedName;
            if (!Rows.TryGetValue(key, out var list)) Rows[key] = list = new List<Dictionary<string, object>>();
            return list;
        }

        public static IEnumerable<PropertyDefinition> AllProperties(ClassDefinition c)
        {
            var chain = new List<ClassDefinition>();
            for (var k = c; k != null; k = k.BaseClass) chain.Insert(0, k);
            return chain.SelectMany(k => k.Properties);
        }

        public static IEnumerable<DataPropertyDefinition> Identity(ClassDefinition c)
        {
            for (var k = c; k != null; k = k.BaseClass) if (k.IdentityProperties.Count > 0) return k.IdentityProperties;
            return Enumerable.Empty<DataPropertyDefinition>();
        }

        public void Save()
        {
            var root = new XElement("FdoStore");
            foreach (var sc in Contexts)
                root.Add(new XElement("SpatialContext", new XAttribute("Name", sc.Name ?? ""), new XAttribute("Description", sc.Description ?? ""),
                    new XAttribute("CoordinateSystem", sc.CoordinateSystem ?? ""), new XAttribute("ExtentType", (int)sc.ExtentType),
                    new XAttribute("XYTolerance", sc.XYTolerance), new XAttribute("ZTolerance", sc.ZTolerance),
                    new XElement("Wkt", sc.CoordinateSystemWkt ?? ""), new XElement("Extent", sc.Extent == null ? "" : Convert.ToBase64String(sc.Extent))));
            foreach (var s in Schemas)
            {
                var xs = SchemaXml.Write(s);
                foreach (var c in s.Classes)
                {
                    var xc = xs.Elements("Class").First(e => (string)e.Attribute("Name") == c.Name);
                    if (!Rows.TryGetValue(c.QualifiedName, out var rows)) continue;
                    foreach (var row in rows)
                        xc.Add(new XElement("Feature", row.Where(kv => kv.Value != null).Select(kv => new XElement("Value", new XAttribute("Name", kv.Key), ValueText(kv.Value)))));
                }
                root.Add(xs);
            }
            string tmp = Path + ".tmp";
            new XDocument(root).Save(tmp);
            if (File.Exists(Path)) File.Delete(Path);
            File.Move(tmp, Path);
            stamp = File.GetLastWriteTimeUtc(Path);
        }

        private void Load(XElement root)
        {
            foreach (var x in root.Elements("SpatialContext"))
            {
                string ext = (string)x.Element("Extent");
                Contexts.Add(new SpatialContextData
                {
                    Name = (string)x.Attribute("Name"), Description = (string)x.Attribute("Description"),
                    CoordinateSystem = (string)x.Attribute("CoordinateSystem"), CoordinateSystemWkt = (string)x.Element("Wkt"),
                    ExtentType = (SpatialContextExtentType)(int)x.Attribute("ExtentType"),
                    XYTolerance = (double)x.Attribute("XYTolerance"), ZTolerance = (double)x.Attribute("ZTolerance"),
                    Extent = string.IsNullOrEmpty(ext) ? null : Convert.FromBase64String(ext)
                });
            }
            foreach (var xs in root.Elements("Schema"))
            {
                var s = SchemaXml.Read(xs);
                Schemas.Add(s);
                foreach (var c in s.Classes)
                {
                    var xc = xs.Elements("Class").First(e => (string)e.Attribute("Name") == c.Name);
                    var props = AllProperties(c).ToDictionary(p => p.Name);
                    var rows = RowsOf(c);
                    foreach (var xf in xc.Elements("Feature"))
                    {
                        var row = new Dictionary<string, object>();
                        foreach (var xv in xf.Elements("Value"))
                        {
                            string name = (string)xv.Attribute("Name");
                            if (props.TryGetValue(name, out var p)) row[name] = ParseValue(p, xv.Value);
                        }
                        rows.Add(row);
                    }
                }
            }
        }

        internal static string ValueText(object v)
        {
            if (v is byte[] b) return Convert.ToBase64String(b);
            if (v is DateTime d) return d.ToString("o", CultureInfo.InvariantCulture);
            // Mono's "R" gives some doubles one digit short (3562323.7249266002 as 3562323.7249266): those take 17 digits.
            if (v is double x)
            {
                string r = x.ToString("R", CultureInfo.InvariantCulture);
                return double.Parse(r, CultureInfo.InvariantCulture) == x ? r : x.ToString("G17", CultureInfo.InvariantCulture);
            }
            if (v is float f) return f.ToString("R", CultureInfo.InvariantCulture);
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }

        private static object ParseValue(PropertyDefinition p, string text)
        {
            if (p is DataPropertyDefinition dp)
            {
                if (dp.DataType == DataType.DataType_BLOB) return Convert.FromBase64String(text);
                if (dp.DataType == DataType.DataType_DateTime) return DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
                return ToType(dp.DataType, text);
            }
            return Convert.FromBase64String(text);
        }

        public static Type ClrType(DataType t)
        {
            switch (t)
            {
                case DataType.DataType_Boolean: return typeof(bool);
                case DataType.DataType_Byte: return typeof(byte);
                case DataType.DataType_DateTime: return typeof(DateTime);
                case DataType.DataType_Decimal:
                case DataType.DataType_Double: return typeof(double);
                case DataType.DataType_Int16: return typeof(short);
                case DataType.DataType_Int32: return typeof(int);
                case DataType.DataType_Int64: return typeof(long);
                case DataType.DataType_Single: return typeof(float);
                case DataType.DataType_BLOB: return typeof(byte[]);
                default: return typeof(string);
            }
        }

        public static object ToType(DataType t, object v)
        {
            if (v == null) return null;
            var type = ClrType(t);
            if (type == typeof(byte[])) return (byte[])v;
            if (type == typeof(bool) && v is string s) return s == "1" || string.Equals(s, "true", StringComparison.OrdinalIgnoreCase);
            return Convert.ChangeType(v, type, CultureInfo.InvariantCulture);
        }
    }

    /// <summary>Schemas as XML, for the store file and for handing out copies.</summary>
    internal static class SchemaXml
    {
        public static XElement Write(FeatureSchema s)
        {
            var xs = new XElement("Schema", new XAttribute("Name", s.Name ?? ""), new XAttribute("Description", s.Description ?? ""));
            foreach (var c in s.Classes)
            {
                var xc = new XElement("Class", new XAttribute("Name", c.Name ?? ""), new XAttribute("Description", c.Description ?? ""),
                    new XAttribute("Type", c.ClassType == ClassType.ClassType_FeatureClass ? "Feature" : "Class"),
                    new XAttribute("Abstract", c.IsAbstract), new XAttribute("Base", c.BaseClass == null ? "" : c.BaseClass.Name),
                    new XAttribute("Identity", string.Join(",", c.IdentityProperties.Select(p => p.Name))));
                if (c is FeatureClass fc && fc.GeometryProperty != null) xc.Add(new XAttribute("Geometry", fc.GeometryProperty.Name));
                foreach (var p in c.Properties)
                {
                    XElement xp;
                    if (p is DataPropertyDefinition d)
                        xp = new XElement("Data", new XAttribute("DataType", (int)d.DataType), new XAttribute("Length", d.Length),
                            new XAttribute("Precision", d.Precision), new XAttribute("Scale", d.Scale), new XAttribute("Nullable", d.Nullable),
                            new XAttribute("ReadOnly", d.ReadOnly), new XAttribute("AutoGenerated", d.IsAutoGenerated), new XAttribute("Default", d.DefaultValue ?? ""));
                    else if (p is GeometricPropertyDefinition g)
                        xp = new XElement("Geometry", new XAttribute("Types", g.GeometryTypes), new XAttribute("SpatialContext", g.SpatialContextAssociation ?? ""),
                            new XAttribute("HasElevation", g.HasElevation), new XAttribute("HasMeasure", g.HasMeasure));
                    else if (p is RasterPropertyDefinition r)
                        xp = new XElement("Raster", new XAttribute("SpatialContext", r.SpatialContextAssociation ?? ""));
                    else continue;
                    xp.Add(new XAttribute("Name", p.Name ?? ""), new XAttribute("Description", p.Description ?? ""));
                    xp.Add(ConstraintXml((p as DataPropertyDefinition)?.ValueConstraint));
                    xc.Add(xp);
                }
                xs.Add(xc);
            }
            return xs;
        }

        public static FeatureSchema Read(XElement xs)
        {
            var s = new FeatureSchema((string)xs.Attribute("Name"), (string)xs.Attribute("Description"));
            foreach (var xc in xs.Elements("Class"))
            {
                string name = (string)xc.Attribute("Name"), desc = (string)xc.Attribute("Description");
                ClassDefinition c = (string)xc.Attribute("Type") == "Feature" ? (ClassDefinition)new FeatureClass(name, desc) : new Class(name, desc);
                c.IsAbstract = (bool)xc.Attribute("Abstract");
                foreach (var xp in xc.Elements().Where(e => e.Name != "Feature"))
                {
                    string pn = (string)xp.Attribute("Name"), pd = (string)xp.Attribute("Description");
                    PropertyDefinition p;
                    if (xp.Name == "Data")
                        p = new DataPropertyDefinition(pn, pd)
                        {
                            DataType = (DataType)(int)xp.Attribute("DataType"), Length = (int)xp.Attribute("Length"), Precision = (int)xp.Attribute("Precision"),
                            Scale = (int)xp.Attribute("Scale"), Nullable = (bool)xp.Attribute("Nullable"), ReadOnly = (bool)xp.Attribute("ReadOnly"),
                            IsAutoGenerated = (bool)xp.Attribute("AutoGenerated"), DefaultValue = NullIfEmpty((string)xp.Attribute("Default"))
                        };
                    else if (xp.Name == "Geometry")
                        p = new GeometricPropertyDefinition(pn, pd)
                        {
                            GeometryTypes = (int)xp.Attribute("Types"), SpatialContextAssociation = NullIfEmpty((string)xp.Attribute("SpatialContext")),
                            HasElevation = (bool)xp.Attribute("HasElevation"), HasMeasure = (bool)xp.Attribute("HasMeasure")
                        };
                    else p = new RasterPropertyDefinition(pn, pd) { SpatialContextAssociation = NullIfEmpty((string)xp.Attribute("SpatialContext")) };
                    if (p is DataPropertyDefinition dp) dp.ValueConstraint = ConstraintOf(xp, XNamespace.None);
                    c.Properties.Add(p);
                    p.ElementState = SchemaElementState.SchemaElementState_Unchanged;
                }
                foreach (var id in ((string)xc.Attribute("Identity")).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                    c.IdentityProperties.Add((DataPropertyDefinition)c.Properties[id]);
                if (c is FeatureClass fc && xc.Attribute("Geometry") != null)
                    fc.GeometryProperty = (GeometricPropertyDefinition)c.Properties[(string)xc.Attribute("Geometry")];
                s.Classes.Add(c);
            }
            foreach (var xc in xs.Elements("Class"))
            {
                string b = (string)xc.Attribute("Base");
                if (!string.IsNullOrEmpty(b)) s.Classes[(string)xc.Attribute("Name")].BaseClass = s.Classes[b];
            }
            s.AcceptChanges();
            return s;
        }

        static string NullIfEmpty(string s) { return string.IsNullOrEmpty(s) ? null : s; }

        /// <summary>A data property's value constraint: its list values, or its range with bounds and inclusiveness
        /// (null: none). The schema's XML file holds it in the same form.</summary>
        internal static XElement ConstraintXml(PropertyValueConstraint vc)
        {
            if (vc is PropertyValueConstraintList vl) return new XElement("List", vl.ConstraintList.Select(v => ValueXml("Value", v)));
            if (vc is PropertyValueConstraintRange vr)
                return new XElement("Range", new XAttribute("MinInclusive", vr.MinInclusive), new XAttribute("MaxInclusive", vr.MaxInclusive), ValueXml("Min", vr.MinValue), ValueXml("Max", vr.MaxValue));
            return null;
        }

        /// <summary>The value constraint a property's element holds (its List or Range child in namespace ns).</summary>
        internal static PropertyValueConstraint ConstraintOf(XElement xp, XNamespace ns)
        {
            XElement xl = xp.Element(ns + "List"), xr = xp.Element(ns + "Range");
            if (xl != null)
            {
                var vl = new PropertyValueConstraintList();
                vl.ConstraintList.AddRange(xl.Elements(ns + "Value").Select(ValueOf));
                return vl;
            }
            if (xr != null)
                return new PropertyValueConstraintRange(ValueOf(xr.Element(ns + "Min")), ValueOf(xr.Element(ns + "Max")))
                { MinInclusive = (bool)xr.Attribute("MinInclusive"), MaxInclusive = (bool)xr.Attribute("MaxInclusive") };
            return null;
        }

        /// <summary>A constraint's value: its value class, and its text unless it is null.</summary>
        static XElement ValueXml(string tag, DataValue v)
        {
            return v == null ? null : new XElement(tag, new XAttribute("Type", v.GetType().Name), v.IsNull() ? null : new XAttribute("Text", Store.ValueText(v.Raw)));
        }

        static DataValue ValueOf(XElement x)
        {
            if (x == null) return null;
            var v = (DataValue)Activator.CreateInstance(typeof(DataValue).Assembly.GetType("OSGeo.FDO.Expression." + (string)x.Attribute("Type"), true));
            v.SetRaw((string)x.Attribute("Text"));
            return v;
        }

        public static FeatureSchema Copy(FeatureSchema s) { return Read(Write(s)); }
    }

    internal abstract class CommandBase : ICommand
    {
        protected readonly IConnectionImp conn;
        protected CommandBase(IConnectionImp conn) { this.conn = conn; }
        public IConnection Connection { get { return conn; } }
        public void Dispose() { }
        protected Store Store { get { return conn.Store ?? throw new Exception("Connection is not open."); } }
    }

    internal abstract class FeatureCommandBase : CommandBase
    {
        protected FeatureCommandBase(IConnectionImp conn) : base(conn) { }
        public Identifier FeatureClassName { get; set; }
        public void SetFeatureClassName(string value) { FeatureClassName = new Identifier(value); }
        public Filter.Filter Filter { get; set; }
        public void SetFilter(string filterText) { Filter = string.IsNullOrEmpty(filterText) ? null : OSGeo.FDO.Filter.Filter.Parse(filterText); }

        protected ClassDefinition Class
        {
            get
            {
                string name = FeatureClassName == null ? null : FeatureClassName.Text;
                return Store.FindClass(name) ?? throw new Exception("Feature class '" + name + "' was not found.");
            }
        }

        protected IEnumerable<Dictionary<string, object>> Matching(ClassDefinition c)
        {
            var props = new HashSet<string>(Store.AllProperties(c).Select(p => p.Name));
            // The filter's property names are checked as it is applied, whatever rows the class holds.
            Evaluator.Names(Filter, n => { if (!props.Contains(n)) throw new Exception("Property '" + n + "' is not a property of class '" + c.Name + "'."); });
            return Store.RowsOf(c).Where(r => Evaluator.Matches(Filter, n => r.TryGetValue(n, out var v) ? v : null)).ToList();
        }

        /// <summary>Stores the values given for a feature, converted to the types of their properties.</summary>
        internal static void Assign(ClassDefinition c, Dictionary<string, object> row, PropertyValueCollection values)
        {
            var props = Store.AllProperties(c).ToDictionary(p => p.Name);
            foreach (var pv in values)
            {
                string name = pv.Name.Text;
                if (!props.TryGetValue(name, out var p)) throw new Exception("Property '" + name + "' is not a property of class '" + c.Name + "'.");
                object v = Evaluator.Value(pv.Value, n => row.TryGetValue(n, out var x) ? x : null);
                row[name] = p is DataPropertyDefinition d ? Store.ToType(d.DataType, v) : v;
            }
        }
    }

    internal partial class DescribeSchemaCommand : CommandBase, IDescribeSchema
    {
        public DescribeSchemaCommand(IConnectionImp c) : base(c) { }
        public string SchemaName { get; set; }
        public FeatureSchemaCollection Execute()
        {
            var result = new FeatureSchemaCollection(null);
            foreach (var s in Store.Schemas)
                if (string.IsNullOrEmpty(SchemaName) || s.Name == SchemaName) result.Add(SchemaXml.Copy(s));
            if (!string.IsNullOrEmpty(SchemaName) && result.Count == 0) throw new Exception("Schema '" + SchemaName + "' does not exist.");
            return result;
        }
    }

    internal class ApplySchemaCommand : CommandBase, IApplySchema
    {
        public ApplySchemaCommand(IConnectionImp c) : base(c) { }
        public FeatureSchema FeatureSchema { get; set; }

        /// <summary>Adds the schema, or merges it into the one of its name: deleted classes go, the others replace theirs (features kept).</summary>
        public void Execute()
        {
            conn.CheckWritable();
            var given = FeatureSchema ?? throw new Exception("No feature schema to apply.");
            var store = Store;
            var copy = SchemaXml.Copy(given);
            var existing = store.Schemas[given.Name];
            if (existing == null)
            {
                foreach (var c in given.Classes)
                    if (c.ElementState == SchemaElementState.SchemaElementState_Deleted) copy.Classes.Remove(copy.Classes[c.Name]);
                store.Schemas.Add(copy);
            }
            else
            {
                foreach (var c in given.Classes)
                {
                    var old = existing.Classes[c.Name];
                    if (c.ElementState == SchemaElementState.SchemaElementState_Deleted)
                    {
                        if (old != null) { existing.Classes.Remove(old); store.Rows.Remove(old.QualifiedName); }
                        continue;
                    }
                    var fresh = copy.Classes[c.Name];
                    copy.Classes.Remove(fresh);
                    fresh.BaseClass = fresh.BaseClass == null ? null : existing.Classes[fresh.BaseClass.Name] ?? fresh.BaseClass;
                    if (old != null) existing.Classes.Insert(existing.Classes.IndexOf(old), fresh);
                    else existing.Classes.Add(fresh);
                    if (old != null) existing.Classes.Remove(old);
                }
                existing.Description = given.Description;
            }
            store.Save();
            given.AcceptChanges();
        }
    }

    internal class CreateDataStoreCommand : CommandBase, ICreateDataStore
    {
        private readonly PropertyDictionary props = new PropertyDictionary("File");
        public CreateDataStoreCommand(IConnectionImp c) : base(c) { }
        public IDataStorePropertyDictionary DataStoreProperties { get { return props; } }
        public void Execute()
        {
            string path = IConnectionImp.StorePath(props) ?? throw new Exception("Data store property 'File' is required.");
            Store.Create(path);
        }
    }

    internal class CreateSpatialContextCommand : CommandBase, ICreateSpatialContext
    {
        public CreateSpatialContextCommand(IConnectionImp c) : base(c) { }
        public string Name { get; set; }
        public string Description { get; set; }
        public string CoordinateSystem { get; set; }
        public string CoordinateSystemWkt { get; set; }
        public SpatialContextExtentType ExtentType { get; set; }
        public byte[] Extent { get; set; }
        public double XYTolerance { get; set; }
        public double ZTolerance { get; set; }
        public void Execute()
        {
            conn.CheckWritable();
            var list = Store.Contexts;
            int i = list.FindIndex(s => s.Name == Name);
            // A name already in use always throws here; the library's command has an
            // UpdateExisting setting that replaces the existing context instead.
            if (i >= 0) throw new Exception("Spatial context '" + Name + "' already exists.");
            // Given a WKT alone, the context's coordinate system is the one the WKT names.
            if (string.IsNullOrEmpty(CoordinateSystem) && !string.IsNullOrEmpty(CoordinateSystemWkt))
                CoordinateSystem = CoordinateSystemWkt.Split('"')[1];
            var data = new SpatialContextData
            {
                Name = Name, Description = Description, CoordinateSystem = CoordinateSystem, CoordinateSystemWkt = CoordinateSystemWkt,
                ExtentType = ExtentType, Extent = Extent, XYTolerance = XYTolerance, ZTolerance = ZTolerance
            };
            list.Add(data);
            Store.Save();
        }
    }

    internal class GetSpatialContextsCommand : CommandBase, IGetSpatialContexts
    {
        public GetSpatialContextsCommand(IConnectionImp c) : base(c) { }
        public bool ActiveOnly { get; set; }
        public ISpatialContextReader Execute()
        {
            var list = ActiveOnly ? Store.Contexts.Take(1).ToList() : Store.Contexts.ToList();
            return new SpatialContextReader(list);
        }
    }

    /// <summary>The first spatial context of a file is its active one.</summary>
    internal class SpatialContextReader : ISpatialContextReader
    {
        private readonly List<SpatialContextData> list;
        private int at = -1;
        public SpatialContextReader(List<SpatialContextData> list) { this.list = list; }
        SpatialContextData Cur { get { return list[at]; } }
        public bool ReadNext() { return ++at < list.Count; }
        public string GetName() { return Cur.Name; }
        public string GetDescription() { return Cur.Description; }
        public string GetCoordinateSystem() { return Cur.CoordinateSystem; }
        public string GetCoordinateSystemWkt() { return Cur.CoordinateSystemWkt; }
        public SpatialContextExtentType GetExtentType() { return Cur.ExtentType; }
        public byte[] GetExtent() { return Cur.Extent; }
        public double GetXYTolerance() { return Cur.XYTolerance; }
        public double GetZTolerance() { return Cur.ZTolerance; }
        public bool IsActive() { return at == 0; }
        public void Close() { }
        public void Dispose() { }
    }

    internal class SelectCommand : FeatureCommandBase, ISelect
    {
        public SelectCommand(IConnectionImp c) : base(c) { }
        public IdentifierCollection PropertyNames { get; } = new IdentifierCollection();

        public IFeatureReader Execute()
        {
            var c = Class;
            IEnumerable<Dictionary<string, object>> rows = Matching(c);
            var classCopy = SchemaXml.Copy(c.Parent as FeatureSchema).Classes[c.Name];
            if (PropertyNames.Count == 0) return new FeatureReader(classCopy, rows.Select(r => new Dictionary<string, object>(r)).ToList());
            var result = new List<Dictionary<string, object>>();
            foreach (var r in rows)
            {
                var row = new Dictionary<string, object>();
                foreach (var id in PropertyNames)
                    row[id.Text] = Evaluator.Value(id, n => r.TryGetValue(n, out var v) ? v : null);
                result.Add(row);
            }
            var names = new HashSet<string>(PropertyNames.Select(p => p.Text));
            foreach (var p in classCopy.Properties.ToList()) if (!names.Contains(p.Name)) classCopy.Properties.Remove(p);
            return new FeatureReader(classCopy, result);
        }
    }

    internal class InsertCommand : CommandBase, IInsert
    {
        public InsertCommand(IConnectionImp c) : base(c) { }
        public Identifier FeatureClassName { get; set; }
        public void SetFeatureClassName(string value) { FeatureClassName = new Identifier(value); }
        public PropertyValueCollection PropertyValues { get; } = new PropertyValueCollection();

        /// <summary>Adds one feature; identity properties left empty get the next number. Answers the new feature.</summary>
        public IFeatureReader Execute()
        {
            conn.CheckWritable();
            string name = FeatureClassName == null ? null : FeatureClassName.Text;
            var c = Store.FindClass(name) ?? throw new Exception("Feature class '" + name + "' was not found.");
            var rows = Store.RowsOf(c);
            var row = new Dictionary<string, object>();
            FeatureCommandBase.Assign(c, row, PropertyValues);
            foreach (var id in Store.Identity(c))
            {
                if (row.TryGetValue(id.Name, out var v) && v != null) continue;
                if (id.DataType != DataType.DataType_Int32 && id.DataType != DataType.DataType_Int64 && id.DataType != DataType.DataType_Int16)
                    throw new Exception("Identity property '" + id.Name + "' needs a value.");
                long next = rows.Select(r => r.TryGetValue(id.Name, out var x) && x != null ? Convert.ToInt64(x) : 0).DefaultIfEmpty(0).Max() + 1;
                row[id.Name] = Store.ToType(id.DataType, next);
            }
            foreach (var p in Store.AllProperties(c).OfType<DataPropertyDefinition>())
                if (!row.ContainsKey(p.Name) && p.DefaultValue != null) row[p.Name] = Store.ToType(p.DataType, p.DefaultValue);
            rows.Add(row);
            Store.Save();
            var classCopy = SchemaXml.Copy(c.Parent as FeatureSchema).Classes[c.Name];
            return new FeatureReader(classCopy, new List<Dictionary<string, object>> { new Dictionary<string, object>(row) });
        }

    }

    internal class UpdateCommand : FeatureCommandBase, IUpdate
    {
        public UpdateCommand(IConnectionImp c) : base(c) { }
        public PropertyValueCollection PropertyValues { get; } = new PropertyValueCollection();
        public int Execute()
        {
            conn.CheckWritable();
            var c = Class;
            int n = 0;
            foreach (var row in Matching(c)) { Assign(c, row, PropertyValues); n++; }
            Store.Save();
            return n;
        }
    }

    internal class DeleteCommand : FeatureCommandBase, IDelete
    {
        public DeleteCommand(IConnectionImp c) : base(c) { }
        public int Execute()
        {
            conn.CheckWritable();
            var c = Class;
            var gone = new HashSet<Dictionary<string, object>>(Matching(c));
            int n = Store.RowsOf(c).RemoveAll(gone.Contains);
            Store.Save();
            return n;
        }
    }

    /// <summary>Reads features one by one; a null value read with a typed getter throws, as with a real provider.</summary>
    internal class FeatureReader : IFeatureReader
    {
        private readonly ClassDefinition cls;
        private readonly List<Dictionary<string, object>> rows;
        private int at = -1;

        public FeatureReader(ClassDefinition cls, List<Dictionary<string, object>> rows) { this.cls = cls; this.rows = rows; }
        internal List<Dictionary<string, object>> Rows { get { return rows; } }

        public bool ReadNext() { return ++at < rows.Count; }
        public void Close() { at = rows.Count; }
        public void Dispose() { }
        public ClassDefinition GetClassDefinition() { return cls; }
        public int GetDepth() { return 0; }

        private object Get(string name)
        {
            if (at < 0 || at >= rows.Count) throw new Exception("The reader is not positioned on a feature.");
            if (!rows[at].TryGetValue(name, out var v) && Store.AllProperties(cls).All(p => p.Name != name))
                throw new Exception("Property '" + name + "' is not in the reader.");
            if (v == null) throw new Exception("Property '" + name + "' value is NULL.");
            return v;
        }

        public bool IsNull(string name)
        {
            if (at < 0 || at >= rows.Count) throw new Exception("The reader is not positioned on a feature.");
            return !rows[at].TryGetValue(name, out var v) || v == null;
        }
        public string GetString(string name) { return Convert.ToString(Get(name), CultureInfo.InvariantCulture); }
        public bool GetBoolean(string name) { return Convert.ToBoolean(Get(name), CultureInfo.InvariantCulture); }
        public byte GetByte(string name) { return Convert.ToByte(Get(name), CultureInfo.InvariantCulture); }
        public DateTime GetDateTime(string name) { return Convert.ToDateTime(Get(name), CultureInfo.InvariantCulture); }
        public double GetDouble(string name) { return Convert.ToDouble(Get(name), CultureInfo.InvariantCulture); }
        public short GetInt16(string name) { return Convert.ToInt16(Get(name), CultureInfo.InvariantCulture); }
        public int GetInt32(string name) { return Convert.ToInt32(Get(name), CultureInfo.InvariantCulture); }
        public long GetInt64(string name) { return Convert.ToInt64(Get(name), CultureInfo.InvariantCulture); }
        public float GetSingle(string name) { return Convert.ToSingle(Get(name), CultureInfo.InvariantCulture); }
        public byte[] GetGeometry(string name) { return (byte[])Get(name); }
    }
}
