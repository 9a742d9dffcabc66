// Stand-in for the map server platform API: string, int, property and command collections, and the
// typed properties feature commands and readers carry.
using System;
using System.Collections;
using System.Collections.Generic;

namespace OSGeo.MapGuide
{
    /// <summary>A list the platform's collections share: Add, Count, GetItem, indexer, enumeration.</summary>
    public class MgListCollection<T> : MgGuardDisposable, IEnumerable<T>
    {
        protected readonly List<T> items = new List<T>();

        public MgListCollection() { }
        public MgListCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public int Count { get { return items.Count; } }
        public int GetCount() { return items.Count; }
        public T this[int index] { get { return items[index]; } set { items[index] = value; } }
        /// <summary>
        /// An index out of range throws List's ArgumentOutOfRangeException here, not the platform's
        /// MgIndexOutOfRangeException.
        /// </summary>
        public T GetItem(int index) { return items[index]; }
        public virtual void Add(T value) { items.Add(value); }
        public virtual void Insert(int index, T value) { items.Insert(index, value); }
        public virtual bool Remove(T value) { return items.Remove(value); }
        public virtual void RemoveAt(int index) { items.RemoveAt(index); }
        public void Clear() { items.Clear(); }
        public bool Contains(T value) { return items.Contains(value); }
        public int IndexOf(T value) { return items.IndexOf(value); }
        public void CopyTo(T[] array, int arrayIndex) { items.CopyTo(array, arrayIndex); }
        public IEnumerator<T> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public class MgStringCollection : MgListCollection<string>
    {
        public MgStringCollection() { }
        public MgStringCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public static implicit operator System.Collections.Specialized.StringCollection(MgStringCollection strings)
        {
            var result = new System.Collections.Specialized.StringCollection();
            foreach (string s in strings)
                result.Add(s);
            return result;
        }
    }

    public class MgIntCollection : MgListCollection<int>
    {
        public MgIntCollection() { }
        public MgIntCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    public partial class MgPropertyCollection : MgListCollection<MgProperty>
    {
        public MgPropertyCollection() { }
        public MgPropertyCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        /// <summary>
        /// A name that is not in the collection gives null here, unlike the platform, which throws.
        /// </summary>
        public MgProperty this[string name] { get { return items.Find(p => p.GetName() == name); } }
        public bool Contains(string name) { return this[name] != null; }
        public MgProperty GetItem(string name) { return this[name]; }
    }

    public class MgBatchPropertyCollection : MgListCollection<MgPropertyCollection>
    {
        public MgBatchPropertyCollection() { }
        public MgBatchPropertyCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    public class MgParameter : MgNamedSerializable
    {
        public MgParameter(MgProperty value) { Value = value; }
        public MgProperty Value { get; set; }
    }

    public class MgParameterCollection : MgListCollection<MgParameter>
    {
        public MgParameterCollection() { }
        public MgParameterCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    /// <summary>A property: a name and a typed value.</summary>
    public abstract partial class MgProperty : MgNamedSerializable
    {
        private string name;

        protected MgProperty(string name) { this.name = name; }
        protected MgProperty(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public string GetName() { return name; }
        public void SetName(string value) { name = value; }
        public string Name { get { return name; } set { name = value; } }
        public abstract object ObjectValue { get; }
    }

    public partial class MgNullableProperty : MgProperty
    {
        private object value;
        protected MgNullableProperty(string name, object value) : base(name) { this.value = value; }
        public bool IsNull() { return value == null; }
        public override object ObjectValue { get { return value; } }
    }

    public class MgStringProperty : MgNullableProperty
    {
        public MgStringProperty(string name, string value) : base(name, value) { }
        /// <summary>
        /// A property made with a null string returns null here. The platform's GetValue throws
        /// when the property is null.
        /// </summary>
        public string GetValue() { return (string)ObjectValue; }
    }

    public class MgDoubleProperty : MgNullableProperty
    {
        public MgDoubleProperty(string name, double value) : base(name, value) { }
        public double GetValue() { return (double)ObjectValue; }
    }

    public class MgInt32Property : MgNullableProperty
    {
        public MgInt32Property(string name, int value) : base(name, value) { }
        public int GetValue() { return (int)ObjectValue; }
        public int Value { get { return GetValue(); } }
    }

    public class MgBooleanProperty : MgNullableProperty
    {
        public MgBooleanProperty(string name, bool value) : base(name, value) { }
        public bool GetValue() { return (bool)ObjectValue; }
    }

    public class MgByteProperty : MgNullableProperty
    {
        public MgByteProperty(string name, byte value) : base(name, value) { }
        public byte GetValue() { return (byte)ObjectValue; }
    }

    public class MgInt16Property : MgNullableProperty
    {
        public MgInt16Property(string name, short value) : base(name, value) { }
        public short GetValue() { return (short)ObjectValue; }
    }

    public class MgSingleProperty : MgNullableProperty
    {
        public MgSingleProperty(string name, float value) : base(name, value) { }
        public float GetValue() { return (float)ObjectValue; }
    }

    public class MgDateTimeProperty : MgNullableProperty
    {
        public MgDateTimeProperty(string name, MgDateTime value) : base(name, value) { }
        public MgDateTime GetValue() { return (MgDateTime)ObjectValue; }
    }

    public class MgBlobProperty : MgNullableProperty
    {
        public MgBlobProperty(string name, MgByteReader value) : base(name, value) { }
    }

    public class MgClobProperty : MgNullableProperty
    {
        public MgClobProperty(string name, MgByteReader value) : base(name, value) { }
    }

    public partial class MgFeatureProperty : MgNullableProperty
    {
        public MgFeatureProperty(string name, MgFeatureReader value) : base(name, value) { }
    }

    public class MgInt64Property : MgNullableProperty
    {
        public MgInt64Property(string name, long value) : base(name, value) { }
        public long GetValue() { return (long)ObjectValue; }
    }

    public class MgGeometryProperty : MgNullableProperty
    {
        public MgGeometryProperty(string name, MgByteReader value) : base(name, value) { }
        public MgByteReader GetValue() { return (MgByteReader)ObjectValue; }
    }

    /// <summary>A feature command of an update batch (insert, update, delete).</summary>
    public abstract class MgFeatureCommand : MgGuardDisposable
    {
    }

    /// <summary>Inserts the rows of a batch into a feature class.</summary>
    public partial class MgInsertFeatures : MgFeatureCommand
    {
        public MgInsertFeatures(string featureClassName, MgBatchPropertyCollection propertyValues)
        {
            FeatureClassName = featureClassName;
            PropertyValues = propertyValues;
        }

        public string FeatureClassName { get; private set; }
        public MgBatchPropertyCollection PropertyValues { get; private set; }
    }

    public class MgFeatureCommandCollection : MgListCollection<MgFeatureCommand>
    {
        public MgFeatureCommandCollection() { }
        public MgFeatureCommandCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    public partial class MgDateTime : MgSerializable
    {
        public MgDateTime(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgDateTime(DateTime value) { Value = value; }
        public DateTime Value { get; private set; }
    }

    public class MgRaster : MgSerializable
    {
        public MgRaster(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }
}
