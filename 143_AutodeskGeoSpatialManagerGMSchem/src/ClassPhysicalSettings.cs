/*
 * Stores a class's table-mapping choice and, in the subclasses, the table settings of each
 * database. GetDefaultClassPhysicalSettings chooses the subclass from the static
 * SchemaEditorForm.ProviderType, so its result depends on which provider is current when it is
 * called. Equality compares the Values() arrays position by position. Each subclass therefore
 * extends base.Values() by appending to it, which keeps TableType first and makes adding a
 * property to the comparison a one-line change.
 */
using System;
using System.Linq;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Table mapping of one class (the class editor's physical settings, beside PropertyPhysicalSettings
    /// for its properties); the subclasses add the settings of each database. CopyFrom keeps the
    /// runtime type, and == compares the values.
    /// </summary>
    public class ClassPhysicalSettings
    {
        public enum TableMappingType { Default, ConcreteTable, BaseTable }

        public TableMappingType TableType { get; set; }
        public bool IsPhysicalMappingChanged { get; set; }

        /// <summary>The values == compares (the change flag takes no part).</summary>
        protected virtual object[] Values() { return new object[] { TableType }; }

        /// <summary>A copy of the same runtime type.</summary>
        public static ClassPhysicalSettings CopyFrom(ClassPhysicalSettings from)
        {
            // MemberwiseClone is a shallow copy. The shown settings classes hold only strings,
            // enums, ints and bools, so the copy can be changed without touching the source.
            return from == null ? null : (ClassPhysicalSettings)from.MemberwiseClone();
        }

        /// <summary>The settings of the current provider's database; unknown providers get the base class.</summary>
        public static ClassPhysicalSettings GetDefaultClassPhysicalSettings()
        {
            // A SqlServer provider, for example, gets a ClassPhysicalSettings4SqlServer whose
            // IdentitySeed and IdentityIncrement start at 1 and whose strings start empty.
            switch (SchemaEditorForm.ProviderType)
            {
                case SchemaEditorForm.FdoProviderType.Oracle: return new ClassPhysicalSettings4Oracle();
                case SchemaEditorForm.FdoProviderType.MySql: return new ClassPhysicalSettings4MySql();
                case SchemaEditorForm.FdoProviderType.SqlServer: return new ClassPhysicalSettings4SqlServer();
                default: return new ClassPhysicalSettings();
            }
        }

        public static bool operator ==(ClassPhysicalSettings left, ClassPhysicalSettings right)
        {
            // This covers the same instance and also two nulls.
            if (object.ReferenceEquals(left, right))
                return true;
            // The casts to object keep the null checks from calling this operator again. The type
            // check means a base instance never equals an Oracle instance, even when both have the
            // same TableType.
            if ((object)left == null || (object)right == null || left.GetType() != right.GetType())
                return false;
            // SequenceEqual uses default equality on the boxed values: strings compare by content,
            // and enums and ints by value. Two SqlServer settings that differ only in IdentitySeed
            // (1 against 2) are therefore unequal.
            return left.Values().SequenceEqual(right.Values());
        }

        public static bool operator !=(ClassPhysicalSettings left, ClassPhysicalSettings right)
        {
            return !(left == right);
        }

        /// <summary>
        /// A null or an object of another type becomes null through as, so Equals returns false for
        /// it.
        /// </summary>
        public override bool Equals(object obj) { return this == obj as ClassPhysicalSettings; }
        public override int GetHashCode() { return base.GetHashCode(); }
    }

    public class ClassPhysicalSettings4Oracle : ClassPhysicalSettings
    {
        public string TableName { get; set; } = "";
        public string PrimaryKeyName { get; set; } = "";
        public string Owner { get; set; } = "";
        public string DataBase { get; set; } = "";
        public string TableSpace { get; set; } = "";
        /// <summary>
        /// Oracle compares TableType, TableName, PrimaryKeyName, Owner, DataBase and TableSpace, in
        /// that order.
        /// </summary>
        protected override object[] Values() { return base.Values().Concat(new object[] { TableName, PrimaryKeyName, Owner, DataBase, TableSpace }).ToArray(); }
    }

    public class ClassPhysicalSettings4SqlServer : ClassPhysicalSettings
    {
        public enum TextInRowType { Unspecified, InRow, NotInRow }

        public string TableName { get; set; } = "";
        public string PrimaryKeyName { get; set; } = "";
        public string Owner { get; set; } = "";
        public string DataBase { get; set; } = "";
        public TextInRowType TextInRow { get; set; }
        public string TextFileGroup { get; set; } = "";
        public string TableFileGroup { get; set; } = "";
        public string IndexFileGroup { get; set; } = "";
        public int IdentitySeed { get; set; } = 1;
        public int IdentityIncrement { get; set; } = 1;
        public bool GloballyUnique { get; set; }
        protected override object[] Values()
        {
            return base.Values().Concat(new object[] { TableName, PrimaryKeyName, Owner, DataBase, TextInRow, TextFileGroup,
                TableFileGroup, IndexFileGroup, IdentitySeed, IdentityIncrement, GloballyUnique }).ToArray();
        }
    }

    public class ClassPhysicalSettings4MySql : ClassPhysicalSettings
    {
        public enum StorageEngineType { Unknown, MyISAM, ISAM, InnoDB, BDB, Merge, Memory, Federated, Archive, CSV, Example, NDB_Clustered }

        public string TableName { get; set; } = "";
        public string PrimaryKeyName { get; set; } = "";
        public string DataBase { get; set; } = "";
        public string DataDirectory { get; set; } = "";
        public string IndexDirectory { get; set; } = "";
        public StorageEngineType StorageEngine { get; set; }
        protected override object[] Values() { return base.Values().Concat(new object[] { TableName, PrimaryKeyName, DataBase, DataDirectory, IndexDirectory, StorageEngine }).ToArray(); }
    }
}
