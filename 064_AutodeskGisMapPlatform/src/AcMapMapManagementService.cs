/*
 * Wraps a native map management service for an AutoCAD database. Callers can list maps, create a
 * map and switch the current map, and the service raises five map events to managed subscribers.
 * GetInstance looks up the native service for a database and caches one wrapper per native pointer
 * in a static table, so repeated calls return the same object with its event subscriptions still
 * attached. A wrapper that owns its native object is registered by pointer when it is built and
 * unregistered in Dispose.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using System.Runtime.CompilerServices;

public class AcMapMapManagementService : OSGeo.MapGuide.MgService {
  /// <summary>
  /// Static cache from a native service pointer to its wrapper. Only GetInstance fills it, and
  /// nothing in this class removes entries.
  /// </summary>
  private static System.Collections.Hashtable g_htService = new System.Collections.Hashtable();
  private IntPtr swigCPtr;

  public AcMapMapManagementService(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapMapManagementServiceToMgService(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
    // Register the wrapper object so that pInvoke can find it from the pointer value
    if (cPtr != IntPtr.Zero)
    {
        // Only register the wrapper if the object is destroyed by this
        // wrapper class because we want to keep the wrapper registered to
        // the pointer until the wrapper is destroyed.
        if (cMemoryOwn)
        {
            OSGeo.MapGuide.MapApiPINVOKE.RegisterWrapper(cPtr, this);
        }
    }
  }

  protected AcMapMapManagementService() : this(IntPtr.Zero, false) {
  }

  ~AcMapMapManagementService() {
    Dispose();
  }

  /// <summary>
  /// Clearing swigCMemOwn first stops a second call from deleting again. Unregistering before the
  /// delete removes the pointer-to-wrapper mapping while the native object still exists.
  /// </summary>
  public override void Dispose() {
    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.UnregisterWrapper(swigCPtr, this);
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapMapManagementService(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapMapManagementService obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public event MapAddedHandler MapAdded {
    // Synchronized makes add and remove lock on this instance, so concurrent subscribe and
    // unsubscribe calls on any of the five events do not lose handlers.
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_mapAdded += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_mapAdded -= value;
    }
  }

  /// <summary>
  /// Invokes the handlers with this service as sender and does nothing when there are none. The
  /// other four On methods follow the same pattern.
  /// </summary>
  public void OnMapAdded(AcMapMappingEventArgs args) {
    if (m_mapAdded != null) m_mapAdded(this, args);
  }
  private MapAddedHandler m_mapAdded;

  public event MapRemovedHandler MapRemoved {
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_mapRemoved += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_mapRemoved -= value;
    }
  }

  public void OnMapRemoved(AcMapMappingEventArgs args) {
    if (m_mapRemoved != null) m_mapRemoved(this, args);
  }
  private MapRemovedHandler m_mapRemoved;

  public event MapToBecomeCurrentHandler MapToBecomeCurrent {
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_mapToBecomeCurrent += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_mapToBecomeCurrent -= value;
    }
  }

  public void OnMapToBecomeCurrent(AcMapMapChangeEventArgs args) {
    if (m_mapToBecomeCurrent != null) m_mapToBecomeCurrent(this, args);
  }
  private MapToBecomeCurrentHandler m_mapToBecomeCurrent;

  public event MapBecameCurrentHandler MapBecameCurrent {
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_mapBecameCurrent += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_mapBecameCurrent -= value;
    }
  }

  public void OnMapBecameCurrent(AcMapMapChangeEventArgs args) {
    if (m_mapBecameCurrent != null) m_mapBecameCurrent(this, args);
  }
  private MapBecameCurrentHandler m_mapBecameCurrent;

  public event MapRenamedHandler MapRenamed {
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_mapRenamed += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_mapRenamed -= value;
    }
  }

  public void OnMapRenamed(AcMapMapChangeEventArgs args) {
    if (m_mapRenamed != null) m_mapRenamed(this, args);
  }
  private MapRenamedHandler m_mapRenamed;

  public AcMapMapCollection GetMaps() {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapManagementService_GetMaps(swigCPtr);
    // createObject picks the wrapper type from the returned pointer, and the new wrapper owns that
    // pointer; a zero pointer gives null.
    return (cPtr == IntPtr.Zero) ? null : (AcMapMapCollection)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public AcMapMap CreateNewMap(string mapName) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapManagementService_CreateNewMap(swigCPtr, mapName);
    // Returns null when the native call gives no pointer; otherwise the returned wrapper owns the
    // new map's pointer.
    return (cPtr == IntPtr.Zero) ? null : (AcMapMap)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public void SetCurrentMap(AcMapMap map) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapMapManagementService_SetCurrentMap(swigCPtr, AcMapMap.getCPtr(map));
  }

  /// <summary>
  /// Unlike GetInstance, this does not use the cache and builds a new wrapper on each call.
  /// </summary>
  internal static AcMapMapManagementService GetInstanceInternal(long unmanagedDb) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapManagementService_GetInstanceInternal(unmanagedDb);
    return (cPtr == IntPtr.Zero) ? null : (AcMapMapManagementService)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapManagementService_GetClassId(swigCPtr);
  }

  public static AcMapMapManagementService GetInstance(global::Autodesk.AutoCAD.DatabaseServices.Database db) {
    AcMapMapManagementService ret = null;

    // The database's unmanaged object pointer is passed as a 64-bit integer to find the native
    // service.
    IntPtr p = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapManagementService_GetInstanceInternal(((IntPtr)db.UnmanagedObject).ToInt64());
    // A pointer seen before returns its cached wrapper. A zero pointer is stored as null on the
    // first miss, so later calls with it return null from the table.
    if (g_htService.Contains(p)) {
        ret = (AcMapMapManagementService)(g_htService[p]);
    } else {
        ret = (p == IntPtr.Zero) ? null : (AcMapMapManagementService)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(p), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(p), OSGeo.MapGuide.MapApiPINVOKE.getClassName(p), p, true);
        g_htService[p] = ret;
    }
    return ret;
  }

  /// <summary>
  /// Delegates to the static AcMapMap.GetCurrentMap and does not use this service's native pointer.
  /// </summary>
  public AcMapMap GetCurrentMap() {
    return AcMapMap.GetCurrentMap();
  }

  public AcMapMap CurrentMap { // read/write property
    get {
      return GetCurrentMap();
    }
    set {
      SetCurrentMap(value);
    }
  }

  public AcMapMapCollection Maps { // read-only property
    get {
      return GetMaps();
    }
  }

}
}
