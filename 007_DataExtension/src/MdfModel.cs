// Stands in for the map definition format model (MdfModel, the native library behind the feature
// source document) and the platform's std::wstring handle (std.ValueHandle), as this part reaches them
// through pointers: each struct is a native cell holding a handle to the managed object of 056's
// FeatureSource model (Autodesk.Gis.ObjectModels.FeatureSource), so a pointer's members read and
// change the feature source document itself.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using FS = Autodesk.Gis.ObjectModels.FeatureSource;

namespace MdfModel
{
    /// <summary>The native cells of the managed objects: one per object, kept while the object lives.</summary>
    internal static unsafe class Cells
    {
        private static readonly ConditionalWeakTable<object, Cell> cells = new ConditionalWeakTable<object, Cell>();
        private static readonly Dictionary<string, IntPtr> strings = new Dictionary<string, IntPtr>();

        private sealed class Cell
        {
            public readonly IntPtr Pointer;
            public Cell(object target)
            {
                Pointer = Marshal.AllocHGlobal(IntPtr.Size);
                *(IntPtr*)Pointer = GCHandle.ToIntPtr(GCHandle.Alloc(target, GCHandleType.Weak));
            }
            ~Cell()
            {
                GCHandle.FromIntPtr(*(IntPtr*)Pointer).Free();
                Marshal.FreeHGlobal(Pointer);
            }
        }

        /// <summary>The cell of an object (null for none).</summary>
        public static void* Of(object target)
        {
            if (target == null)
                return null;
            return cells.GetValue(target, t => new Cell(t)).Pointer.ToPointer();
        }

        public static T Target<T>(IntPtr handle) where T : class
        {
            return (T)GCHandle.FromIntPtr(handle).Target;
        }

        /// <summary>A null-terminated copy of the text, made once per distinct text.</summary>
        public static char* Chars(string text)
        {
            text = text ?? "";
            lock (strings)
            {
                IntPtr p;
                if (!strings.TryGetValue(text, out p))
                    strings[text] = p = Marshal.StringToHGlobalUni(text);
                return (char*)p;
            }
        }
    }

    public unsafe struct Extension
    {
        private IntPtr handle;
        internal FS.Extension Model => Cells.Target<FS.Extension>(handle);

        public CalculatedPropertyCollection* getCalculatedProperties() => (CalculatedPropertyCollection*)Cells.Of(Model.CalculatedPropertys);
        public CalculatedPropertyCollection* GetProps() => getCalculatedProperties();
        public AttributeRelateCollection* getJoins() => (AttributeRelateCollection*)Cells.Of(Model.AttributeRelates);
        public char* getName() => Cells.Chars(Model.Name);
        public char* GetName() => getName();

        /// <summary>Removes the calculated property of that name (none when there is none).</summary>
        public void removeCalculatedProperty(string name)
        {
            FS.CalculatedPropertyCollection props = Model.CalculatedPropertys;
            for (int i = props.Count - 1; i >= 0; i--)
                if (props[i].Name == name)
                    props.RemoveAt(i);
        }

        public void DeleteProp(string name) => removeCalculatedProperty(name);
    }

    public unsafe struct CalculatedPropertyCollection
    {
        private IntPtr handle;
        private FS.CalculatedPropertyCollection Model => Cells.Target<FS.CalculatedPropertyCollection>(handle);

        public int Count => Model.Count;
        public int GetCount() => Model.Count;
        public CalculatedProperty* GetAt(int i) => (CalculatedProperty*)Cells.Of(Model[i]);
    }

    /// <summary>A property of an extension; a calculated property's cell is one too.</summary>
    public unsafe struct Property
    {
        private IntPtr handle;
        public char* getName() => Cells.Chars(Cells.Target<FS.CalculatedProperty>(handle).Name);
    }

    public unsafe struct CalculatedProperty
    {
        private IntPtr handle;
        private FS.CalculatedProperty Model => Cells.Target<FS.CalculatedProperty>(handle);

        public char* getExpressionText() => Cells.Chars(Model.Expression);
        /// <summary>What the property's value is calculated as: its expression.</summary>
        public new char* GetType() => getExpressionText();
        public char* GetName() => Cells.Chars(Model.Name);
    }

    public unsafe struct AttributeRelateCollection
    {
        private IntPtr handle;
        private FS.AttributeRelateCollection Model => Cells.Target<FS.AttributeRelateCollection>(handle);

        public int Count => Model.Count;
        public AttributeRelate* GetAt(int i) => (AttributeRelate*)Cells.Of(Model[i]);
    }

    public unsafe struct AttributeRelate
    {
        public enum RelateType
        {
            ERT_LEFT_OUTER_JOIN = FS.RelateTypeEnum.LeftOuter,
            ERT_RIGHT_OUTER_JOIN = FS.RelateTypeEnum.RightOuter,
            ERT_INNER_JOIN = FS.RelateTypeEnum.Inner,
            ERT_ASSOCIATION = FS.RelateTypeEnum.Association
        }

        private IntPtr handle;
        internal FS.AttributeRelate Model => Cells.Target<FS.AttributeRelate>(handle);
    }

    public unsafe struct RelatePropertyCollection
    {
        private IntPtr handle;
        internal FS.RelatePropertyCollection Model => Cells.Target<FS.RelatePropertyCollection>(handle);
    }

    public unsafe struct RelateProperty
    {
        private IntPtr handle;
        internal FS.RelateProperty Model => Cells.Target<FS.RelateProperty>(handle);
    }
}

namespace std
{
    /// <summary>A native text value (std::wstring) handed between the model's accessors.</summary>
    public unsafe struct ValueHandle
    {
        private IntPtr handle;
        internal string Text => MdfModel.Cells.Target<string>(handle);

        /// <summary>The value cell of a text (the interned text, so the cell lives as long as the process).</summary>
        internal static ValueHandle* Of(string text) => (ValueHandle*)MdfModel.Cells.Of(string.Intern(text ?? ""));
    }
}
