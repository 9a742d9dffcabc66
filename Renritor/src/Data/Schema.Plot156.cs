using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Renritor.Collections.Generic;
using Renritor.Data.DAL;
using HashSet = Renritor.Collections.Generic.HashSet<long>;

namespace Renritor.Data
{
    /// <summary>The kinds of relation between feature classes; a child table's foreign key is an ownership.</summary>
    public enum RelationType
    {
        Ownership = 1
    }

    public partial class FeatureClass
    {
        /// <summary>The columns of the class's table.</summary>
        public Attributes Attributes
        {
            get { return new DBTable(Connection, Table).Attributes; }
        }

        /// <summary>
        /// Collects the features of the classes related to this one as children (by the relation type) that point at
        /// the parent FIDs: for each parent FID, the child FIDs by the child's class id. Only active relations where told.
        /// </summary>
        public void GetChildrenFeatureIDs(ICollection<long> parentFids, HashMap<long, MultiHashMap<long, long, HashSet>> children, int relationType, bool activeOnly)
        {
            if (relationType != (int)RelationType.Ownership)
                return;
            foreach (Relation relation in Connection.Relations[Table, true, false])
            {
                FeatureClass childClass = Connection.FeatureClasses[relation.ChildFeatureClass.Name];
                if ((activeOnly && !relation.Active) || childClass == null)
                    continue;
                foreach (long parentFid in parentFids)
                {
                    MultiHashMap<long, long, HashSet> byClass;
                    if (!children.TryGetValue(parentFid, out byClass))
                        children[parentFid] = byClass = new MultiHashMap<long, long, HashSet>(ContainerManipulators.HashSetManipulator<long>.Instance);
                    foreach (Feature child in Connection.ReadFeatures(relation.ChildFeatureClass, relation.ChildColumnName, parentFid))
                        byClass.Add(childClass.ID, child.FID);
                }
            }
        }
    }

    public partial class TBConnection
    {
        /// <summary>The schema of the connection's database: its tables' columns.</summary>
        public ISchemaInfo GetSchemaInfo()
        {
            return new SchemaInfo(this);
        }
    }
}

namespace Renritor.Data.DAL
{
    /// <summary>The tables and columns of a connection's database.</summary>
    public interface ISchemaInfo
    {
        /// <summary>The column of the table; null where the table has none of that name.</summary>
        AttributeDefinition GetLazyAttribute(string tableName, string columnName);
    }

    internal sealed class SchemaInfo : ISchemaInfo
    {
        private readonly TBConnection connection;
        private readonly Dictionary<string, Attributes> tables = new Dictionary<string, Attributes>(StringComparer.OrdinalIgnoreCase);

        public SchemaInfo(TBConnection connection)
        {
            this.connection = connection;
        }

        public AttributeDefinition GetLazyAttribute(string tableName, string columnName)
        {
            Attributes columns;
            if (!tables.TryGetValue(tableName, out columns))
                tables[tableName] = columns = new DBTable(connection, tableName).Attributes;
            return columns[columnName];
        }
    }

    /// <summary>The kinds of value a condition compares a column with.</summary>
    public enum ParameterType
    {
        Int64
    }

    /// <summary>Builds conditions in the syntax of a connection's database.</summary>
    public interface ISqlBuilder
    {
        /// <summary>"column IN (v1, v2, ...)" over the values written as numbers (a map layer's filter); a condition nothing meets for no values.</summary>
        string BuildInCondition(string columnName, ParameterType type, System.Collections.IEnumerable values, AttributeDefinition attribute);
    }

    /// <summary>The database layer of a connection's database type (SQLite: the only one here).</summary>
    public class Factory
    {
        private static readonly Factory sqlite = new Factory();

        public static Factory GetInstance(TBConnection connection)
        {
            if (connection == null)
                throw new ArgumentNullException("connection");
            return sqlite;
        }

        public ISqlBuilder CreateSqlBuilder(TBConnection connection)
        {
            return new SqlBuilder();
        }

        private sealed class SqlBuilder : ISqlBuilder
        {
            public string BuildInCondition(string columnName, ParameterType type, System.Collections.IEnumerable values, AttributeDefinition attribute)
            {
                List<string> literals = new List<string>();
                foreach (object value in values)
                    literals.Add(Convert.ToInt64(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture));
                string column = attribute == null ? columnName : attribute.Name;
                return literals.Count == 0 ? "1 = 0" : column + " IN (" + string.Join(", ", literals.Distinct()) + ")";
            }
        }
    }
}
