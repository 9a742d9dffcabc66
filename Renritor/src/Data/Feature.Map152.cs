using System;
using System.Collections.Generic;

namespace Renritor.Data
{
    /// <summary>How a feature class is drawn and kept.</summary>
    public enum FeatureClassType
    {
        Unknown,
        Point,
        Line,
        Polygon,
        Label,
        PointDatabase,
        LineDatabase,
        Edge,
        Network
    }

    /// <summary>A feature class of a data connection: its name and type.</summary>
    public partial class FeatureClass
    {
        public FeatureClass(TBConnection connection, string name, FeatureClassType type)
        {
            Connection = connection;
            Name = name;
            Type = type;
        }

        public TBConnection Connection { get; private set; }

        /// <summary>The class's id (TB_FEATURECLASS), the TID of its features.</summary>
        public long ID { get; internal set; }

        /// <summary>The table holding the class's features by their FID (column ID).</summary>
        public string TableName { get; internal set; }

        public string Name { get; private set; }

        public FeatureClassType Type { get; private set; }

        /// <summary>The type a layer format names (a type name, any case); Unknown for anything else.</summary>
        public static FeatureClassType GetFeatureClassType(string layerFormat)
        {
            FeatureClassType type;
            if (!string.IsNullOrEmpty(layerFormat) && Enum.TryParse(layerFormat.Trim(), true, out type) && Enum.IsDefined(typeof(FeatureClassType), type))
                return type;
            return FeatureClassType.Unknown;
        }
    }

    /// <summary>A feature of a feature class: its id, geometry and attributes.</summary>
    public partial class Feature
    {
        public Feature(FeatureClass featureClass, long fid)
        {
            FeatureClass = featureClass;
            FID = fid;
            Attributes = new AttributeCollection();
        }

        public FeatureClass FeatureClass { get; private set; }

        public long FID { get; private set; }

        public Renritor.Graphic.Geometry Geometry { get; set; }

        public AttributeCollection Attributes { get; private set; }
    }

    /// <summary>The attributes of a feature by column name; an unknown name gives null.</summary>
    public class AttributeCollection : List<Attribute>
    {
        public Attribute this[string name]
        {
            get { return Find(a => string.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }
    }

    /// <summary>A column value of a feature.</summary>
    public partial class Attribute
    {
        public Attribute(string name, object value)
        {
            Name = name;
            Value = value;
        }

        public string Name { get; private set; }

        public object Value { get; set; }

        public string ValueString
        {
            get { return Value == null || Value is DBNull ? null : Convert.ToString(Value, System.Globalization.CultureInfo.InvariantCulture); }
        }

        /// <summary>The value as a number; NaN when it is empty.</summary>
        public double ValueDouble
        {
            get { return Value == null || Value is DBNull ? double.NaN : Convert.ToDouble(Value, System.Globalization.CultureInfo.InvariantCulture); }
        }
    }
}
