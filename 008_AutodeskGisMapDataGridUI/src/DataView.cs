/*
 * Reads the rows of one feature class or table into the data grid and writes edited values back to
 * the data store. DataView opens an FDO connection through Storage only when it is first needed,
 * finds its class with a describe-schema command, and caches both until ReleaseSession.
 * UpdateQuery calls Query, which reads every feature into a dictionary of values, drops the rows
 * the find filter rejects, wraps the rest in RowId objects holding identity and order values, and
 * sorts them. Changing the filter or the order only releases the query, so the rows are read again
 * on the next UpdateQuery. SetPropertyValue converts each edit and either writes it at once with
 * an update command or queues it until the outermost TransactionCommit.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>
    /// The int is an index into the view's current rows.
    /// </summary>
    public delegate void DataViewRowEventHandler(object sender, int rowIndex);
    public delegate void DataViewEventHandler();

    /// <summary>The data the grid shows: the rows of one feature class, table, layer or survey point set.</summary>
    public interface IDataView
    {
        QualifiedDataName DataName { get; }
        string VisibleName { get; }
        IDataViewEntity IEntity { get; }
        IDataViewSurvey ISurvey { get; }
        bool HasExtension { get; }
        bool HasJoin { get; }
        bool IsPropertyFilterSet { get; }
        string FilterPropertyName { get; set; }
        string FilterPropertyValue { get; set; }
        /// <summary>The columns: the class's data properties.</summary>
        IList<DataPropertyDefinition> Properties { get; }
        void UpdateQuery();
        void SetOrderBy(string[] names, bool bAscending, bool byStatus);
        int GetCount();
        bool FeaturesAvailable();
        object GetPropertyValue(int index, string name);
        bool SetPropertyValue(int index, string name, object value, bool bCommit);
        bool GetPropertyValueReadOnly(int index, string name);
        bool IsReadOnly();
        bool MakeWritable();
        void TransactionStart();
        void TransactionCommit();
        void TransactionRollback();
        bool IsDeleted(int index);
        bool HasError(int index);
        string GetErrorMessage(int index);
        bool IsRowCheckedOut(int index);
        int GetCheckedOutCount();
        void SelectClear();
        void SelectSet(List<int> listToSelect);
        void SelectActive(int index);
        int SelectCount();
        IEnumerable<int> SelectEnumerator();
        int GetActiveIndex();
        event DataViewRowEventHandler RowAdded;
        event DataViewRowEventHandler RowRemoved;
        event DataViewRowEventHandler RowChanged;
        event DataViewEventHandler RefreshNeeded;
        event DataViewEventHandler ReloadNeeded;
        event DataViewEventHandler Destroyed;
        event DataViewEventHandler VisibleNameChanged;
        event DataViewEventHandler SelectionChanged;
    }

    /// <summary>A view whose rows are drawn in the drawing (a layer).</summary>
    public interface IDataViewEntity
    {
        bool SelectSearch();
        void ZoomToSelectedRows();
        void ZoomToRowList(List<int> rows);
        bool SelectRowsFromSelectionSet();
        void FeedPoint(int index);
    }

    /// <summary>A view of survey points.</summary>
    public interface IDataViewSurvey
    {
        bool CreatePoint(Autodesk.Gis.Map.Survey.SurveyEngineCOGOOperationType opType);
        bool CopySelectedPoints();
        bool RemoveSelectedPoints();
        bool DeleteSelectedPoints();
        bool PastePoints();
        bool CanPaste { get; }
        bool CanRemove { get; }
    }

    public enum HighlightType
    {
        Selection, Unglow, NoGlow, NoGlowAll, ClearSelection, SuperGlow, SuperGlowToSelection, SuperGlowToNoGlow
    }

    /// <summary>
    /// One row: the identity values of a feature, its values for the current order, and its values
    /// (read again from the data store after CacheClear).
    /// </summary>
    public class RowId : IDisposable
    {
        /// <summary>
        /// Maps each identity property name to its value, copied from the row's values when it was
        /// read; IdentityFilter builds the filter that finds this row's feature again from these
        /// values.
        /// </summary>
        internal readonly Dictionary<string, object> Ids;
        /// <summary>
        /// Holds one value per order-by name, in the order SetOrderBy received the names; an entry
        /// is null when the row has no such column, and the whole array is null when no order is
        /// set.
        /// </summary>
        internal object[] OrderValues;
        /// <summary>
        /// Becomes null after CacheClear or Dispose; RowAt reads the values again before they are
        /// used.
        /// </summary>
        internal Dictionary<string, object> Values;

        internal RowId(Dictionary<string, object> ids, Dictionary<string, object> values)
        {
            Ids = ids;
            Values = values;
        }

        /// <summary>Compares the order values one by one; a null value comes first.</summary>
        public static int CompareOrderByValues(RowId x, RowId y)
        {
            // Only the shorter of the two arrays is compared, so [1, "a"] against [1] gives 0, and
            // a row with no order values equals every other row.
            int n = Math.Min(x.OrderValues == null ? 0 : x.OrderValues.Length, y.OrderValues == null ? 0 : y.OrderValues.Length);
            for (int i = 0; i < n; i++)
            {
                object a = x.OrderValues[i], b = y.OrderValues[i];
                // A string is compared by the current culture; any other value converts b to a's
                // type first, so an int 5 against a long 7 becomes 5.CompareTo(7), which is -1.
                int c = a == null ? (b == null ? 0 : -1) : b == null ? 1
                    : a is string ? string.Compare((string)a, (string)b, StringComparison.CurrentCulture)
                    : ((IComparable)a).CompareTo(Convert.ChangeType(b, a.GetType(), CultureInfo.InvariantCulture));
                if (c != 0)
                    return c;
            }
            return 0;
        }

        /// <summary>
        /// Keeps Ids and OrderValues, so the row keeps its place and can still be found by
        /// identity; RowAt reloads its values.
        /// </summary>
        public void CacheClear()
        {
            Values = null;
        }

        public void Dispose()
        {
            Values = null;
        }
    }

    /// <summary>
    /// The base of the data views: reads the rows of its class from the feature source's data store
    /// (through the feature data stand-in), keeps the order, the find filter, the selection and the
    /// active row, and writes edited values back to the data store.
    /// </summary>
    internal abstract partial class DataView : IDataView, IDisposable
    {
        /// <summary>
        /// The data name the view was built with: it gives the feature source to connect to, the
        /// class to read, and the view's equality.
        /// </summary>
        protected QualifiedDataName m_rQualifiedDataName;
        /// <summary>
        /// Indexes into Rows; SelectSet stores the caller's list itself rather than a copy, and
        /// ReleaseQuery empties it because the indexes point at the old rows.
        /// </summary>
        protected List<int> m_rSelectList = new List<int>();
        /// <summary>
        /// -1 means there is no active row.
        /// </summary>
        protected int m_nActiveRow = -1;
        protected bool m_bAsc = true;
        /// <summary>
        /// Opened on first use by Session and closed by ReleaseSession.
        /// </summary>
        protected IConnection m_pSession;
        private readonly DocumentStorage m_storage;
        private string m_visibleName;
        private string m_filterName = string.Empty;
        private string m_filterValue = string.Empty;
        /// <summary>
        /// Null means the rows keep the order in which the reader returned them.
        /// </summary>
        private string[] m_orderBy;
        /// <summary>
        /// Set by UpdateQuery after Query runs and cleared by ReleaseQuery.
        /// </summary>
        private bool m_bQueried;
        private ClassDefinition m_class;
        private List<DataPropertyDefinition> m_properties;
        /// <summary>
        /// Each entry is a row, a property name and the already converted value, queued in edit
        /// order until TransactionCommit writes it or TransactionRollback drops it.
        /// </summary>
        private readonly List<KeyValuePair<RowId, KeyValuePair<string, object>>> m_pending = new List<KeyValuePair<RowId, KeyValuePair<string, object>>>();
        /// <summary>
        /// Nesting depth of TransactionStart calls; changes are written only when it is zero.
        /// </summary>
        private int m_nTransaction;

        protected DataView(DocumentStorage rDocumentStorage, QualifiedDataName name)
        {
            m_storage = rDocumentStorage;
            m_rQualifiedDataName = name;
        }

        public event DataViewRowEventHandler RowAdded;
        public event DataViewRowEventHandler RowRemoved;
        public event DataViewRowEventHandler RowChanged;
        public event DataViewEventHandler RefreshNeeded;
        public event DataViewEventHandler ReloadNeeded;
        public event DataViewEventHandler Destroyed;
        public event DataViewEventHandler VisibleNameChanged;
        public event DataViewEventHandler SelectionChanged;

        protected void raise_RowAdded(int index) { RowAdded?.Invoke(this, index); }
        protected void raise_RowRemoved(int index) { RowRemoved?.Invoke(this, index); }
        protected void raise_RowChanged(int index) { RowChanged?.Invoke(this, index); }
        /// <summary>
        /// While DelayRefresh is true the event is dropped, not deferred; nothing here raises it
        /// again later.
        /// </summary>
        protected void raise_RefreshNeeded() { if (!DelayRefresh) RefreshNeeded?.Invoke(); }
        protected void raise_ReloadNeeded() { ReloadNeeded?.Invoke(); }
        protected void raise_Destroyed() { Destroyed?.Invoke(); }
        protected void raise_SelectionChanged() { SelectionChanged?.Invoke(); }

        public virtual QualifiedDataName DataName { get { return m_rQualifiedDataName; } }
        public DocumentStorage Storage { get { return m_storage; } }
        public bool DelayRefresh { get; set; }

        public string VisibleName
        {
            get { return m_visibleName; }
            set
            {
                // Assigning the same name again raises no VisibleNameChanged.
                if (m_visibleName == value)
                    return;
                m_visibleName = value;
                VisibleNameChanged?.Invoke();
            }
        }

        public virtual IDataViewEntity IEntity { get { return null; } }
        public virtual IDataViewSurvey ISurvey { get { return null; } }
        public virtual bool HasExtension { get { return false; } }
        public virtual bool HasJoin { get { return false; } }
        public virtual bool SupportsSearchToSelect { get { return false; } }
        /// <summary>The extension the view shows (none: a view shows its class).</summary>
        public string ExtensionName { get { return string.Empty; } }

        /// <summary>The class the rows are read from (schema:class).</summary>
        protected string ClassName
        {
            get
            {
                QualifiedDataName name = m_rQualifiedDataName;
                // The class comes from the kind of data name; a data name of any other kind gives
                // null. For example, schema "SHP" with feature class "Roads" gives "SHP:Roads",
                // while an empty schema gives "Roads".
                string cls = name is DataTableDataName ? ((DataTableDataName)name).DataTable
                    : name is LayerDataName ? ((LayerDataName)name).FeatureClass
                    : name is SurveyPointsDataName ? ((SurveyPointsDataName)name).FeatureClass : null;
                return string.IsNullOrEmpty(name.Schema) ? cls : name.Schema + ":" + cls;
            }
        }

        /// <summary>The rows of the current query.</summary>
        protected abstract List<RowId> Rows { get; }

        #region Session and schema
        /// <summary>The open connection to the feature source's data store.</summary>
        protected IConnection Session
        {
            get
            {
                // The first use connects through Storage with the data name's feature source;
                // later uses share that connection.
                if (m_pSession == null)
                    m_pSession = Storage.Connect(m_rQualifiedDataName.FeatureSource);
                return m_pSession;
            }
        }

        public void ReleaseSession()
        {
            // The cached class and columns come from the closed connection, so they are cleared
            // too; the next access describes the schema again over a new session.
            if (m_pSession != null)
                m_pSession.Close();
            m_pSession = null;
            m_class = null;
            m_properties = null;
        }

        protected ClassDefinition Class
        {
            get
            {
                // Resolved once per session; a failed lookup throws and caches nothing.
                if (m_class == null)
                    m_class = FindClass(ClassName);
                return m_class;
            }
        }

        /// <summary>The data store's class of that name (schema:class, or a class name alone).</summary>
        private ClassDefinition FindClass(string qualifiedName)
        {
            using (var describe = (OSGeo.FDO.Commands.Schema.IDescribeSchema)Session.CreateCommand(CommandType.CommandType_DescribeSchema))
            {
                // "Roads" has one part and matches a class of that name in any schema; "SHP:Roads"
                // matches only in schema SHP.
                string[] parts = qualifiedName.Split(':');
                foreach (FeatureSchema schema in describe.Execute())
                    foreach (ClassDefinition cls in schema.Classes)
                        if (cls.Name == parts[parts.Length - 1] && (parts.Length == 1 || schema.Name == parts[0]))
                            return cls;
            }
            // The message is the name searched for. Class, Properties, IsReadOnly and Query all
            // throw this when the class is absent.
            throw new InvalidOperationException(qualifiedName);
        }

        public IList<DataPropertyDefinition> Properties
        {
            get
            {
                if (m_properties == null)
                    m_properties = Class.Properties.OfType<DataPropertyDefinition>().ToList();
                return m_properties;
            }
        }

        private DataPropertyDefinition Property(string name)
        {
            return Properties.FirstOrDefault(p => p.Name == name);
        }

        private bool IsIdentity(string name)
        {
            return Class.IdentityProperties.Cast<DataPropertyDefinition>().Any(p => p.Name == name);
        }

        /// <summary>Whether the feature source's data store is a survey data store.</summary>
        protected bool IsValidSurveyDataStore()
        {
            return Autodesk.Gis.Map.Survey.SurveyEngine.IsValidSurveyDataStore(Session);
        }

        public virtual bool FeaturesAvailable()
        {
            // False when there is no storage or when the storage no longer finds the feature
            // source.
            return Storage != null && Storage.FindFeatureSource(m_rQualifiedDataName.FeatureSource) != null;
        }

        public virtual unsafe bool ReferenceFeatureSource(char* fsname)
        {
            // Exact, case-sensitive comparison with the native string.
            return m_rQualifiedDataName.FeatureSource == new string(fsname);
        }
        #endregion

        #region Query
        /// <summary>
        /// Only a non-empty find text turns the filter on; naming a column alone does not.
        /// </summary>
        public bool IsPropertyFilterSet { get { return !string.IsNullOrEmpty(m_filterValue); } }

        /// <summary>The column the find text is looked for in; empty for every column.</summary>
        public string FilterPropertyName
        {
            get { return m_filterName; }
            // Null is stored as empty; changing the column does not requery, only a new find text
            // does.
            set { m_filterName = value ?? string.Empty; }
        }

        public string FilterPropertyValue
        {
            get { return m_filterValue; }
            set
            {
                // Null and empty count as the same text, so clearing an already empty filter does
                // not requery.
                if ((value ?? string.Empty) == m_filterValue)
                    return;
                m_filterValue = value ?? string.Empty;
                ForceRequery();
            }
        }

        public void SetOrderBy(string[] names, bool bAscending, bool byStatus)
        {
            m_orderBy = names;
            m_bAsc = bAscending;
            // Only releases the query; the rows are read and sorted again on the next UpdateQuery.
            ForceRequery();
        }

        /// <summary>Reads the rows when the last query was released.</summary>
        public void UpdateQuery()
        {
            // An empty result is never treated as current, so an empty class or a filter that
            // matches nothing is queried again on every call.
            if (m_bQueried && Rows.Count > 0)
                return;
            Query();
            m_bQueried = true;
        }

        /// <summary>
        /// Reads the class's features: each row that passes the find filter (the text found, in any
        /// case, in the filter column's value, or in any column's when none is named), in the order
        /// the order-by columns give.
        /// </summary>
        protected virtual void Query()
        {
            // The subclass's list is cleared and refilled in place, so code holding that list sees
            // the new rows.
            List<RowId> rows = Rows;
            rows.Clear();
            string[] ids = Class.IdentityProperties.Cast<DataPropertyDefinition>().Select(p => p.Name).ToArray();
            foreach (Dictionary<string, object> values in Read(Class, null))
            {
                // Values are turned into text in the current culture and searched without case:
                // find text "main" with no column named passes a row whose Street is "Main St"; a
                // null value never matches.
                if (IsPropertyFilterSet && !values.Any(v => (m_filterName.Length == 0 || v.Key == m_filterName)
                        && v.Value != null && System.Convert.ToString(v.Value, CultureInfo.CurrentCulture).IndexOf(m_filterValue, StringComparison.CurrentCultureIgnoreCase) >= 0))
                    continue;
                // The identity values are taken from the values just read; identity properties are
                // data properties, so they are always among the keys.
                RowId row = new RowId(ids.ToDictionary(n => n, n => values[n]), values);
                // A column missing from the row yields null, which CompareOrderByValues sorts
                // first.
                row.OrderValues = m_orderBy == null ? null : m_orderBy.Select(n => values.ContainsKey(n) ? values[n] : null).ToArray();
                rows.Add(row);
            }
            if (m_orderBy != null)
                Order();
        }

        /// <summary>Puts the rows in the order of their order values.</summary>
        protected virtual void Order()
        {
            List<RowId> rows = Rows;
            {
                // OrderBy is stable, so rows with equal order values keep reader order; for a
                // descending sort the whole list is reversed, so ties come out in reverse reader
                // order.
                List<RowId> sorted = rows.OrderBy(r => r, Comparer<RowId>.Create(RowId.CompareOrderByValues)).ToList();
                if (!m_bAsc)
                    sorted.Reverse();
                rows.Clear();
                rows.AddRange(sorted);
            }
        }

        /// <summary>The values of each row of another class of the data store.</summary>
        protected List<Dictionary<string, object>> ReadClass(string qualifiedName)
        {
            // Uses the same session and lookup as the view's own class, so an unknown name throws.
            return Read(FindClass(qualifiedName), null);
        }

        /// <summary>The values of the class's data properties of each feature the filter takes.</summary>
        private List<Dictionary<string, object>> Read(ClassDefinition cls, OSGeo.FDO.Filter.Filter filter)
        {
            var result = new List<Dictionary<string, object>>();
            // One select command per call; the command and the reader are disposed before the list
            // is returned.
            using (var select = (ISelect)Session.CreateCommand(CommandType.CommandType_Select))
            {
                select.SetFeatureClassName(cls.QualifiedName);
                if (filter != null)
                    select.Filter = filter;
                using (IFeatureReader reader = select.Execute())
                    while (reader.ReadNext())
                    {
                        var values = new Dictionary<string, object>();
                        foreach (DataPropertyDefinition p in cls.Properties.OfType<DataPropertyDefinition>())
                            values[p.Name] = reader.IsNull(p.Name) ? null : ReadValue(reader, p);
                        result.Add(values);
                    }
            }
            return result;
        }

        private static object ReadValue(IFeatureReader reader, DataPropertyDefinition p)
        {
            switch (p.DataType)
            {
                case DataType.DataType_Boolean: return reader.GetBoolean(p.Name);
                case DataType.DataType_Byte: return reader.GetByte(p.Name);
                case DataType.DataType_DateTime: return reader.GetDateTime(p.Name);
                // Decimal values are read as double.
                case DataType.DataType_Decimal:
                case DataType.DataType_Double: return reader.GetDouble(p.Name);
                case DataType.DataType_Int16: return reader.GetInt16(p.Name);
                case DataType.DataType_Int32: return reader.GetInt32(p.Name);
                case DataType.DataType_Int64: return reader.GetInt64(p.Name);
                case DataType.DataType_Single: return reader.GetSingle(p.Name);
                // Any other data type is read as text.
                default: return reader.GetString(p.Name);
            }
        }

        /// <summary>The filter that finds one row's feature: its identity values.</summary>
        protected static OSGeo.FDO.Filter.Filter IdentityFilter(RowId row)
        {
            // One equality per identity property, joined with AND: Ids {ID = 7, Part = 2} gives ID
            // = 7 AND Part = 2. A row without identity values gives null, and IsReadOnly then
            // keeps such views from writing.
            OSGeo.FDO.Filter.Filter filter = null;
            foreach (KeyValuePair<string, object> id in row.Ids)
            {
                OSGeo.FDO.Filter.Filter one = new OSGeo.FDO.Filter.ComparisonCondition(new Identifier(id.Key),
                    OSGeo.FDO.Filter.ComparisonOperations.ComparisonOperations_EqualTo, Value(id.Value));
                filter = filter == null ? one : new OSGeo.FDO.Filter.BinaryLogicalOperator(filter, OSGeo.FDO.Filter.BinaryLogicalOperations.BinaryLogicalOperations_And, one);
            }
            return filter;
        }

        private static DataValue Value(object value)
        {
            // A null identity value becomes a null string value.
            if (value == null) return new StringValue(null);
            if (value is bool) return new BooleanValue((bool)value);
            if (value is byte) return new ByteValue((byte)value);
            if (value is DateTime) return new DateTimeValue((DateTime)value);
            if (value is double) return new DoubleValue((double)value);
            if (value is short) return new Int16Value((short)value);
            if (value is int) return new Int32Value((int)value);
            if (value is long) return new Int64Value((long)value);
            if (value is float) return new SingleValue((float)value);
            // Any other type, such as decimal, becomes its invariant-culture text.
            return new StringValue(Convert.ToString(value, CultureInfo.InvariantCulture));
        }

        protected RowId RowAt(int index)
        {
            RowId row = Rows[index];
            // When no feature matches the identity any more, the row gets an empty dictionary, and
            // every column then reads as null.
            if (row.Values == null)
                row.Values = Read(Class, IdentityFilter(row)).FirstOrDefault() ?? new Dictionary<string, object>();
            return row;
        }

        /// <summary>Drops the rows; the next UpdateQuery reads them again.</summary>
        protected virtual bool ReleaseQuery()
        {
            // The rows themselves stay in the list until the next Query clears it; the selection
            // and active row are reset because their indexes point at the old rows.
            m_bQueried = false;
            m_rSelectList.Clear();
            m_nActiveRow = -1;
            return true;
        }

        protected virtual bool ForceRequery()
        {
            return ReleaseQuery();
        }

        public virtual int GetCount()
        {
            return Rows.Count;
        }
        #endregion

        #region Values
        public object GetPropertyValue(int index, string name)
        {
            object value;
            // A column the row does not hold reads as null.
            return RowAt(index).Values.TryGetValue(name, out value) ? value : null;
        }

        public bool GetPropertyValueReadOnly(int index, string name)
        {
            DataPropertyDefinition p = Property(name);
            // Identity columns are read-only because rows are found again, and written, by their
            // identity values.
            return IsReadOnly() || p == null || p.ReadOnly || p.IsAutoGenerated || IsIdentity(name);
        }

        /// <summary>A view whose class has no identity cannot name the feature of a row to write it.</summary>
        public virtual bool IsReadOnly()
        {
            // With no identity properties, IdentityFilter cannot name one feature to update.
            return Class.IdentityProperties.Count == 0;
        }

        public virtual bool MakeWritable()
        {
            return !IsReadOnly();
        }

        /// <summary>
        /// Sets a row's value, converted to the property's type (text as the user's culture writes
        /// it; empty text is null); written to the data store at once, or when the transaction is
        /// committed. A value of the wrong form throws.
        /// </summary>
        public bool SetPropertyValue(int index, string name, object value, bool bCommit)
        {
            // A read-only cell returns false rather than throwing.
            if (GetPropertyValueReadOnly(index, name))
                return false;
            DataPropertyDefinition p = Property(name);
            object typed = ConvertValue(value, p);
            // Example: "" for a non-nullable Int32 converts to null and throws ArgumentException
            // with the property name.
            if (typed == null && !p.Nullable)
                throw new ArgumentException(name);
            RowId row = RowAt(index);
            var change = new KeyValuePair<RowId, KeyValuePair<string, object>>(row, new KeyValuePair<string, object>(name, typed));
            // Queued while a transaction is open or when the caller defers the commit; queued
            // changes are written only by a TransactionCommit that brings the depth to zero.
            if (m_nTransaction > 0 || !bCommit)
                m_pending.Add(change);
            else
                Write(new[] { change });
            // The cached value changes at once, so the grid shows the edit before it reaches the
            // data store.
            row.Values[name] = typed;
            raise_RowChanged(index);
            return true;
        }

        private static object ConvertValue(object value, DataPropertyDefinition p)
        {
            // DBNull, null and empty text become null, except that empty text stays "" for a
            // string property.
            if (value == null || value is DBNull || (value is string && ((string)value).Length == 0 && p.DataType != DataType.DataType_String))
                return null;
            Type type = typeof(string);
            switch (p.DataType)
            {
                case DataType.DataType_Boolean: type = typeof(bool); break;
                case DataType.DataType_Byte: type = typeof(byte); break;
                case DataType.DataType_DateTime: type = typeof(DateTime); break;
                case DataType.DataType_Decimal:
                case DataType.DataType_Double: type = typeof(double); break;
                case DataType.DataType_Int16: type = typeof(short); break;
                case DataType.DataType_Int32: type = typeof(int); break;
                case DataType.DataType_Int64: type = typeof(long); break;
                case DataType.DataType_Single: type = typeof(float); break;
            }
            // Parses with the current culture: under a culture that writes decimals with a comma,
            // "1,5" becomes 1.5 for a double, while "abc" for an Int32 throws a FormatException.
            return System.Convert.ChangeType(value, type, CultureInfo.CurrentCulture);
        }

        /// <summary>Writes each change to its row's feature.</summary>
        private void Write(IEnumerable<KeyValuePair<RowId, KeyValuePair<string, object>>> changes)
        {
            // One update command per change, in queue order; two edits to the same row make two
            // updates, and the later one wins for a shared column.
            foreach (var change in changes)
                using (var update = (IUpdate)Session.CreateCommand(CommandType.CommandType_Update))
                {
                    update.SetFeatureClassName(Class.QualifiedName);
                    update.Filter = IdentityFilter(change.Key);
                    update.PropertyValues.Add(new PropertyValue(change.Value.Key, Value(change.Value.Value)));
                    update.Execute();
                }
        }

        public void TransactionStart()
        {
            m_nTransaction++;
        }

        public void TransactionCommit()
        {
            // Each commit undoes one start and only the outermost one writes: Start, Start, Commit
            // writes nothing, and the second Commit writes everything queued. A commit with no
            // open transaction writes changes that were queued with bCommit false.
            if (m_nTransaction > 0)
                m_nTransaction--;
            if (m_nTransaction == 0)
            {
                var changes = m_pending.ToList();
                m_pending.Clear();
                Write(changes);
            }
        }

        /// <summary>Drops the changes not written; their rows are read again.</summary>
        public void TransactionRollback()
        {
            // The depth drops to zero however deep the nesting was; clearing each row's cache
            // throws away the unwritten values shown, so the next RowAt reads the stored ones.
            m_nTransaction = 0;
            foreach (var change in m_pending)
                change.Key.CacheClear();
            m_pending.Clear();
        }

        // Deleted rows and check-in errors belong to the edit sets of long transactions, which the
        // feature data stand-in's data stores do not keep.
        public bool IsDeleted(int index) { return false; }
        public bool HasError(int index) { return false; }
        public string GetErrorMessage(int index) { return null; }
        public virtual bool IsRowCheckedOut(int index) { return false; }
        public virtual int GetCheckedOutCount() { return 0; }
        /// <summary>
        /// RowAt makes sure the row's values are loaded before the row is handed to the native
        /// side.
        /// </summary>
        public virtual unsafe IGWSFeature* GetFeatureByIndex(Int32 index) { return (IGWSFeature*)NativeCells.Of(RowAt(index)); }
        public virtual unsafe IGWSMutableFeature* GetMutableFeatureByIndex(Int32 index) { return (IGWSMutableFeature*)NativeCells.Of(RowAt(index)); }
        #endregion

        #region Selection
        public virtual void SelectClear()
        {
            // A new list replaces the old one, so a list passed earlier to SelectSet is not
            // emptied; no SelectionChanged is raised here.
            m_rSelectList = new List<int>();
            m_nActiveRow = -1;
        }

        public virtual void SelectSet(List<int> listToSelect)
        {
            // A null list leaves the selection unchanged; any other list becomes the selection
            // itself, so the caller's later changes to it show through.
            if (listToSelect != null)
                m_rSelectList = listToSelect;
        }

        public virtual void SelectActive(int index)
        {
            // The index is stored without being checked against the rows.
            m_nActiveRow = index;
        }

        public int SelectCount() { return m_rSelectList.Count; }
        /// <summary>
        /// Returns a copy, so callers can enumerate it while the selection changes.
        /// </summary>
        public IEnumerable<int> SelectEnumerator() { return m_rSelectList.ToList(); }
        public int GetActiveIndex() { return m_nActiveRow; }
        #endregion

        #region Feature service notifications (the native feature service's events)
        /// <summary>
        /// The base view ignores every feature service notification; derived views override the
        /// ones they need.
        /// </summary>
        public virtual unsafe void FeatureSourceSchemaModified(IGWS* gws, char* fsname) { }
        public virtual unsafe void FeatureInstanceInserted(IGWSObject* owner, IGWSFeature* feat) { }
        public virtual unsafe void FeatureInstanceToBeDeleted(IGWSObject* owner, IGWSFeature* feat) { }
        public virtual unsafe void FeatureInstanceDeleteHandled(IGWSObject* owner, IGWSFeature* feat, bool bCancelled) { }
        public virtual unsafe void LayerSourceModified(IGWS* gws, char* lsname, _EGwsLSAttributes modification) { }
        public virtual unsafe void LayerSourceRefreshed(IGWS* gws, char* lsname, FdoIEnvelope* pEnvelope) { }
        public virtual unsafe void AfterEditSetSave(IGWSLayerSource* ls, IGWSFeatureReport* pRep) { }
        #endregion

        public override bool Equals(object obj)
        {
            DataView other = obj as DataView;
            // Views are equal when they have the same concrete type and the same data name text;
            // GetHashCode uses the same text, so equal views hash alike.
            return other != null && other.GetType() == GetType() && other.DataName.ToString() == DataName.ToString();
        }

        public override int GetHashCode()
        {
            return DataName.ToString().GetHashCode();
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // Only the disposing path closes the session; with disposing false nothing is
            // released.
            if (disposing)
                ReleaseSession();
        }
    }
}
