// Stand-in for the CAD program's runtime class information (Autodesk.AutoCAD.Runtime.RXClass and
// RXObject.GetClass): one class object per managed type, derived as the types derive.
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Runtime
{
    [Serializable]
    public sealed class RXClass : RXObject
    {
        private static readonly Dictionary<Type, RXClass> classes = new Dictionary<Type, RXClass>();

        private readonly Type type;

        private RXClass(Type type) { this.type = type; }

        internal static RXClass Of(Type type)
        {
            lock (classes)
            {
                RXClass value;
                if (!classes.TryGetValue(type, out value))
                    classes[type] = value = new RXClass(type);
                return value;
            }
        }

        /// <summary>The entity name drawing files and selection filters use (LWPOLYLINE, AECC_ALIGNMENT, ...).</summary>
        public string DxfName { get { return DatabaseServices.DBObject.DxfNameOf(type); } }

        public bool IsDerivedFrom(RXClass other) { return other != null && other.type.IsAssignableFrom(type); }

        /// <summary>The class name the program knows the type by (AcDbLine, AcDbBlockReference, ...).</summary>
        public string Name { get { return "AcDb" + type.Name; } }

        /// <summary>A new object of the class.</summary>
        public RXObject Create() { return (RXObject)Activator.CreateInstance(type, true); }
    }

    /// <summary>A managed object standing for a native one; disposing releases nothing in the stand-in.</summary>
    [Serializable]
    public abstract class DisposableWrapper : IDisposable
    {
        public void Dispose() { }
    }

    /// <summary>Objects compare by identity, with = and == as well (VB code compares them so).</summary>
    [Serializable]
    public abstract class RXObject : DisposableWrapper
    {
        public static RXClass GetClass(Type type) { return RXClass.Of(type); }

        public static bool operator ==(RXObject a, RXObject b) { return ReferenceEquals(a, b); }

        public static bool operator !=(RXObject a, RXObject b) { return !ReferenceEquals(a, b); }

        public override bool Equals(object obj) { return ReferenceEquals(this, obj); }

        public override int GetHashCode() { return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this); }
    }
}
