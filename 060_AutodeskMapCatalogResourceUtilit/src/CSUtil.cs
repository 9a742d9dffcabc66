// The native half of 060: the map add-on's coordinate-system utility (CSUtil, a native object reached by pointer) and
// its module functions, declared from AutoGenUtil's calls. They end in the add-on's native module, which is not here.
using System.Runtime.InteropServices;

namespace Autodesk.Map.Catalog.Resource.Utility
{
    /// <summary>Projection parameters of a coordinate system, by their place in the native parameter table.</summary>
    public enum MapPrj
    {
        MapPrjCentM, MapPrjOriginLat, MapPrjStdP1, MapPrjStdP2, MapPrjStdP3, MapPrjFE, MapPrjFN, MapPrjScaleFactor
    }

    /// <summary>Angular units of a geographic coordinate system (EPSG unit kinds).</summary>
    public enum EpSgAngularUnits
    {
        epSgAngularUnitNone, epSgAngularUnitDegree, epSgAngularUnitGradian, epSgAngularUnitMinutes, epSgAngularUnitRadian, epSgAngularUnitSecond
    }

    /// <summary>A coordinate system of the native coordinate-system library, used through a pointer.</summary>
    [StructLayout(LayoutKind.Sequential)]
    public unsafe struct CSUtil
    {
        private System.IntPtr _native;

        public char* getCSCode() { fixed (CSUtil* p = &this) return MgCSUtil.getCSCode(p); }
        public char* getUnitCode() { fixed (CSUtil* p = &this) return MgCSUtil.getUnitCode(p); }
        public char* getDatumId() { fixed (CSUtil* p = &this) return MgCSUtil.getDatumId(p); }
        public char* getSpheroidId() { fixed (CSUtil* p = &this) return MgCSUtil.getSpheroidId(p); }
        public double getSpheroidAxis() { fixed (CSUtil* p = &this) return MgCSUtil.getSpheroidAxis(p); }
        public double getSpheroidEccentricSqr() { fixed (CSUtil* p = &this) return MgCSUtil.getSpheroidEccentricSqr(p); }
        public double getNativeLatLengthFactor() { fixed (CSUtil* p = &this) return MgCSUtil.getNativeLatLengthFactor(p); }
        public double getNativeLonLengthFactor() { fixed (CSUtil* p = &this) return MgCSUtil.getNativeLonLengthFactor(p); }
        public int getAngularUnitEnum() { fixed (CSUtil* p = &this) return MgCSUtil.getAngularUnitEnum(p); }
        public int getPrjTypeEnum() { fixed (CSUtil* p = &this) return MgCSUtil.getPrjTypeEnum(p); }
        public double getPrjParam(MapPrj param) { fixed (CSUtil* p = &this) return MgCSUtil.getPrjParam(p, param); }
    }

    /// <summary>The native coordinate-system library's functions.</summary>
    public static unsafe class MgCSUtil
    {
        const string Module = "AcMapCSUtil.dll";
        [DllImport(Module, CharSet = CharSet.Unicode)] internal static extern char* getCSCode(CSUtil* cs);
        [DllImport(Module, CharSet = CharSet.Unicode)] internal static extern char* getUnitCode(CSUtil* cs);
        [DllImport(Module, CharSet = CharSet.Unicode)] internal static extern char* getDatumId(CSUtil* cs);
        [DllImport(Module, CharSet = CharSet.Unicode)] internal static extern char* getSpheroidId(CSUtil* cs);
        [DllImport(Module)] internal static extern double getSpheroidAxis(CSUtil* cs);
        [DllImport(Module)] internal static extern double getSpheroidEccentricSqr(CSUtil* cs);
        [DllImport(Module)] internal static extern double getNativeLatLengthFactor(CSUtil* cs);
        [DllImport(Module)] internal static extern double getNativeLonLengthFactor(CSUtil* cs);
        [DllImport(Module)] internal static extern int getAngularUnitEnum(CSUtil* cs);
        [DllImport(Module)] internal static extern int getPrjTypeEnum(CSUtil* cs);
        [DllImport(Module)] internal static extern double getPrjParam(CSUtil* cs, MapPrj param);
        [DllImport(Module)] public static extern void unloadEpsgDatabase();
        [DllImport(Module)] public static extern void delete(CSUtil* cs);
    }
}
