// Stand-in for the map add-on's native engine (AcMapApiStubs, AcMapApiEvents), managed side: the
// implementations the native forwarders call. Object pointers are handles of the map server
// stand-in's registry (MgObject.GetHandle); the engine's own objects (maps, layers, services) are this
// stand-in's, each handed out under the wrapper type Autodesk.Gis.Map.Platform builds for it.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using CadHost.Native;
using OSGeo.MapGuide;

namespace MapHost
{
    public static partial class NativeBridge
    {
        [DllImport("AcMapApiStubs", EntryPoint = "Host_Register")]
        private static extern void RegisterStub(string name, IntPtr function);

        [DllImport("AcMapApiEvents", EntryPoint = "Host_Register")]
        private static extern void RegisterEvent(string name, IntPtr function);

        /// <summary>Hands both libraries their implementations; the libraries call it on their first use.</summary>
        public static void Register()
        {
            NativeEntries.Register(RegisterStub, typeof(NativeBridge));
            NativeEntries.Register(RegisterEvent, typeof(NativeBridge));
        }

        private const string Platform = "Autodesk.Gis.Map.Platform.";

        /// <summary>A handle of an engine object, held once more for the wrapper the caller builds.</summary>
        internal static IntPtr Handle(object target, string wrapperType = null)
        {
            return MgObject.GetHandle(target, wrapperType);
        }

        internal static T Target<T>(IntPtr handle) where T : class
        {
            return (T)MgObject.GetTarget(handle);
        }

        // Which wrapper createObject builds for a handle: its class id (past the ids the wrappers' class map
        // holds, so that the names decide), namespace and class name.
        private static readonly Dictionary<string, int> classIds = new Dictionary<string, int>();
        private static readonly Dictionary<string, IntPtr> names = new Dictionary<string, IntPtr>();

        private static IntPtr Name(string text)
        {
            lock (names)
            {
                IntPtr name;
                if (!names.TryGetValue(text, out name))
                    names[text] = name = Marshal.StringToHGlobalAnsi(text);
                return name;
            }
        }

        [NativeEntry("getClassId")]
        private static int GetClassId(IntPtr handle)
        {
            string type = MgObject.GetHandleType(handle) ?? "";
            lock (classIds)
            {
                int id;
                if (!classIds.TryGetValue(type, out id))
                    classIds[type] = id = 100000 + classIds.Count;
                return id;
            }
        }

        [NativeEntry("getNameSpace")]
        private static IntPtr GetNameSpace(IntPtr handle)
        {
            string type = MgObject.GetHandleType(handle) ?? "";
            return Name(type.Substring(0, Math.Max(0, type.LastIndexOf('.'))));
        }

        [NativeEntry("getClassName")]
        private static IntPtr GetClassName(IntPtr handle)
        {
            string type = MgObject.GetHandleType(handle) ?? "";
            return Name(type.Substring(type.LastIndexOf('.') + 1));
        }

        // The wrappers' casts to their bases answer the same handle; a wrapper's delete lets go of it.
        [NativeEntry("CSharp_AcMapDisplayManagementServiceToMgService")]
        [NativeEntry("CSharp_AcMapEventArgsToMgGuardDisposable")]
        [NativeEntry("CSharp_AcMapFeatureEntityServiceToMgService")]
        [NativeEntry("CSharp_AcMapFeatureEventArgsToAcMapEventArgs")]
        [NativeEntry("CSharp_AcMapFeatureServiceToMgFeatureService")]
        [NativeEntry("CSharp_AcMapFeatureToBeEventArgsToAcMapFeatureEventArgs")]
        [NativeEntry("CSharp_AcMapFeatureToMgGuardDisposable")]
        [NativeEntry("CSharp_AcMapLabelInfoCollectionToMgGuardDisposable")]
        [NativeEntry("CSharp_AcMapLabelInfoToMgGuardDisposable")]
        [NativeEntry("CSharp_AcMapLayerGroupToMgLayerGroup")]
        [NativeEntry("CSharp_AcMapLayerToMgLayerBase")]
        [NativeEntry("CSharp_AcMapMapCollectionToMgGuardDisposable")]
        [NativeEntry("CSharp_AcMapMapManagementServiceToMgService")]
        [NativeEntry("CSharp_AcMapMapToMgMapBase")]
        [NativeEntry("CSharp_AcMapMappingEventArgsToAcMapEventArgs")]
        [NativeEntry("CSharp_AcMapResourceEventArgsToAcMapEventArgs")]
        [NativeEntry("CSharp_AcMapResourceServiceToMgResourceService")]
        [NativeEntry("CSharp_AcMapSelectionToMgSelectionBase")]
        [NativeEntry("CSharp_AcMapMapViewportToMgMapViewportBase")]
        [NativeEntry("CSharp_MgMapViewportBaseToMgPrintLayoutElementBase")]
        [NativeEntry("CSharp_MgPrintLayoutElementBaseToMgNamedSerializable")]
        [NativeEntry("CSharp_AcMapPrintLayoutServiceToMgPrintLayoutServiceBase")]
        [NativeEntry("CSharp_MgPrintLayoutServiceBaseToMgService")]
        private static IntPtr Upcast(IntPtr handle)
        {
            return handle;
        }

        [NativeEntry("CSharp_delete_AcMapDisplayManagementService")]
        [NativeEntry("CSharp_delete_AcMapFeature")]
        [NativeEntry("CSharp_delete_AcMapFeatureEntityService")]
        [NativeEntry("CSharp_delete_AcMapFeatureEventArgs")]
        [NativeEntry("CSharp_delete_AcMapFeatureService")]
        [NativeEntry("CSharp_delete_AcMapLabelInfo")]
        [NativeEntry("CSharp_delete_AcMapLabelInfoCollection")]
        [NativeEntry("CSharp_delete_AcMapLayer")]
        [NativeEntry("CSharp_delete_AcMapLayerGroup")]
        [NativeEntry("CSharp_delete_AcMapMap")]
        [NativeEntry("CSharp_delete_AcMapMapCollection")]
        [NativeEntry("CSharp_delete_AcMapMapManagementService")]
        [NativeEntry("CSharp_delete_AcMapMappingEventArgs")]
        [NativeEntry("CSharp_delete_AcMapResourceEventArgs")]
        [NativeEntry("CSharp_delete_AcMapResourceService")]
        [NativeEntry("CSharp_delete_AcMapSelection")]
        [NativeEntry("CSharp_delete_AcMapAsyncLayerLoadingTask")]
        [NativeEntry("CSharp_delete_AcMapEditingService")]
        [NativeEntry("CSharp_delete_AcMapFeatureAcquisitionOptions")]
        [NativeEntry("CSharp_delete_AcMapFeatureTransaction")]
        [NativeEntry("CSharp_delete_AcMapIdentityCollection")]
        [NativeEntry("CSharp_delete_AcMapLayerOrientationProperties")]
        [NativeEntry("CSharp_delete_AcMapMapViewport")]
        [NativeEntry("CSharp_delete_AcMapPrintLayout")]
        [NativeEntry("CSharp_delete_AcMapPrintLayoutService")]
        [NativeEntry("CSharp_delete_AcMapSqlDataReader")]
        [NativeEntry("CSharp_delete_MgAsyncTask")]
        private static void Delete(IntPtr handle)
        {
            MgObject.ReleaseHandle(handle);
        }

        // The engine's errors: the wrappers' exception callback is not needed; this stand-in throws managed
        // exceptions itself, which reach the caller through the forwarders.
        [NativeEntry("SWIGRegisterCustomExceptionCallbacks_MapApi")]
        private static void RegisterExceptionCallback(IntPtr callback)
        {
        }
    }
}
