// Stand-in for the map server platform API: the base classes of every platform object. An object
// made by the platform's native layer carries its native pointer (kept for the wrappers that pass
// it back): with the map add-on's engine stand-in, a handle of this registry (a GCHandle of the
// object it stands for). An object made here gets one when it is first handed to that engine.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;

namespace OSGeo.MapGuide
{
    public class MgObject
    {
        public virtual int GetClassId() { return 0; }

        private static readonly Dictionary<IntPtr, Tuple<object, string>> handles = new Dictionary<IntPtr, Tuple<object, string>>();
        private static readonly Dictionary<object, IntPtr> handleOf = new Dictionary<object, IntPtr>(ReferenceEqualityComparer.Instance);
        private static readonly Dictionary<IntPtr, int> holders = new Dictionary<IntPtr, int>();

        /// <summary>The one handle of an object (made on first use), held once more; the wrapper type the
        /// engine names for it (namespace.class), else the object's own.</summary>
        public static IntPtr GetHandle(object target, string wrapperType = null)
        {
            if (target == null) return IntPtr.Zero;
            lock (handles)
            {
                IntPtr handle;
                if (!handleOf.TryGetValue(target, out handle))
                {
                    handle = GCHandle.ToIntPtr(GCHandle.Alloc(target));
                    handleOf[target] = handle;
                    holders[handle] = 0;
                }
                if (wrapperType != null || !handles.ContainsKey(handle))
                    handles[handle] = Tuple.Create(target, wrapperType ?? target.GetType().FullName);
                holders[handle]++;
                return handle;
            }
        }

        /// <summary>The object behind a handle of this registry, else null.</summary>
        public static object GetTarget(IntPtr handle)
        {
            lock (handles)
            {
                Tuple<object, string> entry;
                return handles.TryGetValue(handle, out entry) ? entry.Item1 : null;
            }
        }

        /// <summary>The wrapper type the engine names for a handle (namespace.class).</summary>
        public static string GetHandleType(IntPtr handle)
        {
            lock (handles)
            {
                Tuple<object, string> entry;
                return handles.TryGetValue(handle, out entry) ? entry.Item2 : null;
            }
        }

        /// <summary>A holder lets go; the last frees the handle.</summary>
        public static void ReleaseHandle(IntPtr handle)
        {
            lock (handles)
            {
                Tuple<object, string> entry;
                if (!handles.TryGetValue(handle, out entry) || --holders[handle] > 0) return;
                handles.Remove(handle);
                handleOf.Remove(entry.Item1);
                holders.Remove(handle);
                GCHandle.FromIntPtr(handle).Free();
            }
        }

        private sealed class ReferenceEqualityComparer : IEqualityComparer<object>
        {
            public static readonly ReferenceEqualityComparer Instance = new ReferenceEqualityComparer();
            bool IEqualityComparer<object>.Equals(object x, object y) { return ReferenceEquals(x, y); }
            int IEqualityComparer<object>.GetHashCode(object o) { return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(o); }
        }
    }

    public class MgDisposable : MgObject, IDisposable
    {
        protected bool swigCMemOwn;
        private IntPtr swigCPtr;

        public MgDisposable(IntPtr cPtr, bool cMemoryOwn)
        {
            swigCPtr = cPtr;
            swigCMemOwn = cMemoryOwn;
            // The engine answered an object of this very type: this wrapper takes its state.
            object made = GetTarget(cPtr);
            if (made == null || made == this || made.GetType() != GetType()) return;
            for (Type type = GetType(); type != typeof(MgDisposable); type = type.BaseType)
                foreach (FieldInfo field in type.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
                    field.SetValue(this, field.GetValue(made));
        }

        public MgDisposable() { }

        public static IntPtr getCPtr(MgDisposable obj)
        {
            if (obj != null && obj.swigCPtr == IntPtr.Zero)
                obj.swigCPtr = GetHandle(obj);
            return obj == null ? IntPtr.Zero : obj.swigCPtr;
        }

        public virtual void Dispose()
        {
            swigCPtr = IntPtr.Zero;
            GC.SuppressFinalize(this);
        }
    }

    public class MgGuardDisposable : MgDisposable
    {
        public MgGuardDisposable(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgGuardDisposable() { }
    }

    public class MgSerializable : MgGuardDisposable
    {
        public MgSerializable(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgSerializable() { }
    }

    public class MgNamedSerializable : MgSerializable
    {
        public MgNamedSerializable(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgNamedSerializable() { }
    }

    public class MgResource : MgNamedSerializable
    {
        public MgResource(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgResource() { }
    }

    public partial class MgService : MgDisposable
    {
        public MgService(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgService() { }
    }

    public partial class MgServiceType
    {
        public const int ResourceService = 0;
        public const int FeatureService = 2;
        public const int MappingService = 3;
        public const int RenderingService = 4;
        public const int KmlService = 6;
    }
}
