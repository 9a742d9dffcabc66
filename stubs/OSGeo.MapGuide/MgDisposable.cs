// Stand-in for the map server platform API: the base classes of every platform object. An object
// made by the platform's native layer carries its native pointer (kept for the wrappers that pass
// it back); an object made by this stand-in carries none.
using System;

namespace OSGeo.MapGuide
{
    public class MgObject
    {
        public virtual int GetClassId() { return 0; }
    }

    public class MgDisposable : MgObject, IDisposable
    {
        protected bool swigCMemOwn;
        private IntPtr swigCPtr;

        public MgDisposable(IntPtr cPtr, bool cMemoryOwn)
        {
            swigCPtr = cPtr;
            swigCMemOwn = cMemoryOwn;
        }

        public MgDisposable() { }

        public static IntPtr getCPtr(MgDisposable obj)
        {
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
