using System;
using System.Collections.Generic;
using System.Data;
using Renritor.Data.UnitSupport;

namespace Renritor.Data
{
    /// <summary>
    /// A relation between two feature classes of a data connection: the child class's column that
    /// holds the parent feature's id (a foreign key of the child table).
    /// </summary>
    public class Relation
    {
        public Relation(FeatureClass parentFeatureClass, FeatureClass childFeatureClass, string childColumnName, bool active)
        {
            ParentFeatureClass = parentFeatureClass;
            ChildFeatureClass = childFeatureClass;
            ChildColumnName = childColumnName;
            Active = active;
        }

        public FeatureClass ParentFeatureClass { get; private set; }

        public FeatureClass ChildFeatureClass { get; private set; }

        public string ChildColumnName { get; private set; }

        public bool Active { get; private set; }
    }

    /// <summary>The relations of a connection's feature classes, read from the tables' foreign keys.</summary>
    public class RelationCollection
    {
        private readonly TBConnection connection;

        internal RelationCollection(TBConnection connection)
        {
            this.connection = connection;
        }

        /// <summary>The relations in which the feature class is the parent and/or the child.</summary>
        public List<Relation> this[string featureClassName, bool asParent, bool asChild]
        {
            get
            {
                List<Relation> result = new List<Relation>();
                foreach (Relation relation in All())
                {
                    if ((asParent && string.Equals(relation.ParentFeatureClass.Name, featureClassName, StringComparison.OrdinalIgnoreCase)) ||
                        (asChild && string.Equals(relation.ChildFeatureClass.Name, featureClassName, StringComparison.OrdinalIgnoreCase)))
                        result.Add(relation);
                }
                return result;
            }
        }

        private IEnumerable<Relation> All()
        {
            List<string> tables = new List<string>();
            using (IDbCommand command = connection.TBSysConnection.CreateCommand("SELECT name FROM sqlite_master WHERE type = 'table'"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                    tables.Add(reader.GetString(0));
            }
            List<Relation> relations = new List<Relation>();
            foreach (string table in tables)
            {
                // A table name cannot be a parameter of PRAGMA; the names come from the database itself.
                using (IDbCommand command = connection.TBSysConnection.CreateCommand("PRAGMA foreign_key_list(\"" + table.Replace("\"", "\"\"") + "\")"))
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        FeatureClass parent = new FeatureClass(connection, Convert.ToString(reader["table"]), FeatureClassType.Unknown);
                        FeatureClass child = new FeatureClass(connection, table, FeatureClassType.Unknown);
                        relations.Add(new Relation(parent, child, Convert.ToString(reader["from"]), true));
                    }
                }
            }
            return relations;
        }
    }

    public partial class TBConnection
    {
        /// <summary>The relations between the connection's feature classes.</summary>
        public RelationCollection Relations
        {
            get { return new RelationCollection(this); }
        }

        /// <summary>The feature of a class by its id (the table's ID column), with its attributes; null where there is none.</summary>
        public Feature GetFeature(string featureClassName, long fid)
        {
            List<Feature> features = ReadFeatures(new FeatureClass(this, featureClassName, FeatureClassType.Unknown), "ID", fid);
            return features.Count > 0 ? features[0] : null;
        }

        internal List<Feature> ReadFeatures(FeatureClass featureClass, string columnName, long value)
        {
            List<Feature> features = new List<Feature>();
            string sql = "SELECT * FROM \"" + featureClass.Name.Replace("\"", "\"\"") + "\" WHERE \"" + columnName.Replace("\"", "\"\"") + "\" = @value";
            using (IDbCommand command = TBSysConnection.CreateCommand(sql, "@value", value))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    Feature feature = new Feature(featureClass, Convert.ToInt64(reader["ID"]));
                    for (int i = 0; i < reader.FieldCount; i++)
                        feature.Attributes.Add(new Attribute(reader.GetName(i), Attribute.Read(reader, i)));
                    features.Add(feature);
                }
            }
            return features;
        }
    }

    public partial class Feature
    {
        /// <summary>The features of the classes related to this one as children, which point at this feature.</summary>
        public List<Feature> ChildFeatures
        {
            get
            {
                List<Feature> children = new List<Feature>();
                TBConnection connection = FeatureClass.Connection;
                foreach (Relation relation in connection.Relations[FeatureClass.Name, true, false])
                    children.AddRange(connection.ReadFeatures(relation.ChildFeatureClass, relation.ChildColumnName, FID));
                return children;
            }
        }
    }
}

namespace Renritor.Data.UnitSupport
{
    /// <summary>What a unit is: its type (length, azimuth) and its factor to the type's base unit.</summary>
    public class UnitDefinition
    {
        public UnitDefinition(MeasuringUnit unit, MeasuringUnitType? unitType, double factor)
        {
            Unit = unit;
            UnitType = unitType;
            Factor = factor;
        }

        public MeasuringUnit Unit { get; private set; }

        /// <summary>The unit's type; null for an undefined unit.</summary>
        public MeasuringUnitType? UnitType { get; private set; }

        /// <summary>Meters per unit for a length, radians per unit for an angle.</summary>
        public double Factor { get; private set; }
    }

    /// <summary>The definitions of the measuring units.</summary>
    public static class UnitDefinitions
    {
        public static UnitDefinition UnitDef(MeasuringUnit unit)
        {
            switch (unit)
            {
                case MeasuringUnit.Meter:
                    return new UnitDefinition(unit, MeasuringUnitType.Length, 1.0);
                case MeasuringUnit.Millimeter:
                    return new UnitDefinition(unit, MeasuringUnitType.Length, 0.001);
                case MeasuringUnit.Pixel:
                    return new UnitDefinition(unit, MeasuringUnitType.Length, 0.0254);
                case MeasuringUnit.Radian:
                    return new UnitDefinition(unit, MeasuringUnitType.Azimuth, 1.0);
                case MeasuringUnit.Degree:
                    return new UnitDefinition(unit, MeasuringUnitType.Azimuth, Math.PI / 180.0);
                case MeasuringUnit.Grad:
                    return new UnitDefinition(unit, MeasuringUnitType.Azimuth, Math.PI / 200.0);
                default:
                    return new UnitDefinition(unit, null, 0.0);
            }
        }
    }
}
