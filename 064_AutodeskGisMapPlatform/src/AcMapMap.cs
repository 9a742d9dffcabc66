/*
 * Wraps a native map object, held as an IntPtr, so managed code can read map state, move the view,
 * load and save layers, and raise map events. Each instance method passes swigCPtr to a
 * MapApiPINVOKE entry point. Returned native pointers become managed wrappers through
 * createObject, using the class id, namespace and class name read from that pointer; a zero
 * pointer becomes null. Native strings are copied into managed strings and their buffers freed at
 * once. swigCMemOwn decides whether Dispose unregisters and deletes the native map. GetCurrentMap
 * keeps one wrapper per native pointer in a static table.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

public class AcMapMap : OSGeo.MapGuide.MgMapBase {
  /// <summary>
  /// Hides the base field and holds the pointer to the derived native map. The base class is given
  /// the pointer converted by AcMapMapToMgMapBase instead, and every AcMapMap_ call in this class
  /// passes this field.
  /// </summary>
  internal new IntPtr swigCPtr;
  /// <summary>
  /// With cMemoryOwn true, this wrapper becomes responsible for deleting the native map. It is
  /// registered with MapApiPINVOKE only when the pointer is non-zero and owned. Dispose undoes the
  /// registration only while swigCMemOwn is still true.
  /// </summary>
  public AcMapMap(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapMapToMgMapBase(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
    if(cPtr != IntPtr.Zero) {
      if(cMemoryOwn == true) {      
        MapApiPINVOKE.RegisterWrapper(cPtr, this);
      }	  
    }
  }

  /// <summary>
  /// Starts with a zero, unowned pointer, so nothing is registered and Dispose deletes nothing.
  /// </summary>
  protected AcMapMap() : this(IntPtr.Zero, false) {
  }

  /// <summary>
  /// Lets an owned native map be released even when Dispose is never called explicitly.
  /// </summary>
  ~AcMapMap() {
    Dispose();
  }

public override void Dispose() {
    // swigCMemOwn is cleared before the delete, so a second Dispose, such as the finalizer after
    // an explicit call, skips both unregister and delete. The wrapper leaves the registry before
    // its native object is freed.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.UnregisterWrapper(swigCPtr, this);
      MapApiPINVOKE.delete_AcMapMap(swigCPtr);
    }
    // The pointer is zeroed whether or not the map was owned. After this, instance calls pass a
    // null pointer to native code. SuppressFinalize keeps the finalizer from running Dispose
    // again, and base.Dispose then handles the base pointer.
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  /// <summary>
  /// Returns IntPtr.Zero for a null wrapper, which is how a null map reaches native calls such as
  /// new_AcMapMappingEventArgs.
  /// </summary>
  public static IntPtr getCPtr(AcMapMap obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Each event is raised only through its On method. That method checks for subscribers and
  /// invokes them with this map as sender. With no subscribers, nothing happens.
  /// </summary>
  public event GroupAddedHandler GroupAdded;
  public void OnGroupAdded(AcMapMappingEventArgs args) {
    if (GroupAdded != null)
      GroupAdded(this, args);
  }

  public event GroupRemovedHandler GroupRemoved;
  public void OnGroupRemoved(AcMapMappingEventArgs args) {
    if (GroupRemoved != null)
      GroupRemoved(this, args);
  }

  public event GroupModifiedHandler GroupModified;
  public void OnGroupModified(AcMapMappingEventArgs args) {
    if (GroupModified != null)
      GroupModified(this, args);
  }

  public event LayerAddedHandler LayerAdded;
  public void OnLayerAdded(AcMapMappingEventArgs args) {
    if (LayerAdded != null)
      LayerAdded(this, args);
  }

  public event LayerRemovedHandler LayerRemoved;
  public void OnLayerRemoved(AcMapMappingEventArgs args) {
    if (LayerRemoved != null)
      LayerRemoved(this, args);
  }

  public event LayerModifiedHandler LayerModified;
  public void OnLayerModified(AcMapMappingEventArgs args) {
    if (LayerModified != null)
      LayerModified(this, args);
  }

  public event LayerInitializedHandler LayerInitialized;
  public void OnLayerInitialized(AcMapMappingEventArgs args) {
    if (LayerInitialized != null)
      LayerInitialized(this, args);
  }

  /// <summary>
  /// The cache-loading and all-layers-finished events carry their own argument types rather than
  /// AcMapMappingEventArgs.
  /// </summary>
  public event LayerCacheLoadingStartedHandler LayerCacheLoadingStarted;
  public void OnLayerCacheLoadingStarted(LayerCacheLoadingStartedEventArgs args) {
    if (LayerCacheLoadingStarted != null)
      LayerCacheLoadingStarted(this, args);
  }

  public event LayerCacheLoadingEndedHandler LayerCacheLoadingEnded;
  public void OnLayerCacheLoadingEnded(LayerCacheLoadingEndedEventArgs args) {
    if (LayerCacheLoadingEnded != null)
      LayerCacheLoadingEnded(this, args);
  }

  public event AllLayerLoadingFinishedHandler AllLayerLoadingFinished;
  public void OnAllLayerLoadingFinished(AllLayerLoadingFinishedEventArgs args) {
    if (AllLayerLoadingFinished != null)
      AllLayerLoadingFinished(this, args);
  }

  /// <summary>
  /// Feature-instance events come in before and after pairs for add, modify and remove. Each pair
  /// uses separate argument types.
  /// </summary>
  public event FeatureInstanceToBeAddedHandler FeatureInstanceToBeAdded;
  public void OnFeatureInstanceToBeAdded(FeatureInstanceToBeAddedEventArgs args) {
    if (FeatureInstanceToBeAdded != null)
      FeatureInstanceToBeAdded(this, args);
  }

  public event FeatureInstanceAddedHandler FeatureInstanceAdded;
  public void OnFeatureInstanceAdded(FeatureInstanceAddedEventArgs args) {
    if (FeatureInstanceAdded != null)
      FeatureInstanceAdded(this, args);
  }

  public event FeatureInstanceToBeModifiedHandler FeatureInstanceToBeModified;
  public void OnFeatureInstanceToBeModified(FeatureInstanceToBeModifiedEventArgs args) {
    if (FeatureInstanceToBeModified != null)
      FeatureInstanceToBeModified(this, args);
  }

  public event FeatureInstanceModifiedHandler FeatureInstanceModified;
  public void OnFeatureInstanceModified(FeatureInstanceModifiedEventArgs args) {
    if (FeatureInstanceModified != null)
      FeatureInstanceModified(this, args);
  }

  public event FeatureInstanceToBeRemovedHandler FeatureInstanceToBeRemoved;
  public void OnFeatureInstanceToBeRemoved(FeatureInstanceToBeRemovedEventArgs args) {
    if (FeatureInstanceToBeRemoved != null)
      FeatureInstanceToBeRemoved(this, args);
  }

  public event FeatureInstanceRemovedHandler FeatureInstanceRemoved;
  public void OnFeatureInstanceRemoved(FeatureInstanceRemovedEventArgs args) {
    if (FeatureInstanceRemoved != null)
      FeatureInstanceRemoved(this, args);
  }

  /// <summary>
  /// Takes its argument type from the Internal namespace, unlike the other events.
  /// </summary>
  public event SchemaEditorOpeningHandler SchemaEditorOpening;
  public void OnSchemaEditorOpening(Internal.SchemaEditorOpeningEventArgs args) {
    if (SchemaEditorOpening != null)
      SchemaEditorOpening(this, args);
  }

  /// <summary>
  /// Static, so it needs no map instance and passes no pointer.
  /// </summary>
  public static void ForceScreenRefresh() {
    MapApiPINVOKE.AcMapMap_ForceScreenRefresh();
  }

  /// <summary>
  /// A null envelope reaches native code as IntPtr.Zero through getCPtr.
  /// </summary>
  public virtual void ZoomToExtent(OSGeo.MapGuide.MgEnvelope envelope) {
    MapApiPINVOKE.AcMapMap_ZoomToExtent(swigCPtr, OSGeo.MapGuide.MgEnvelope.getCPtr(envelope));
  }

  public virtual void SetViewCenter(OSGeo.MapGuide.MgPoint center) {
    MapApiPINVOKE.AcMapMap_SetViewCenter(swigCPtr, OSGeo.MapGuide.MgPoint.getCPtr(center));
  }

  public virtual void SetViewScale(double scale) {
    MapApiPINVOKE.AcMapMap_SetViewScale(swigCPtr, scale);
  }

  /// <summary>
  /// The native call returns a Unicode buffer. PtrToStringUni copies it up to the first null
  /// character, and FreeCoTaskMem then releases it, so the caller holds only the managed string.
  /// GetObjectId, GetMapSRS, GetBackgroundColor and GetName follow the same steps.
  /// </summary>
  public string GetSessionId() {
      IntPtr ptr = MapApiPINVOKE.AcMapMap_GetSessionId(swigCPtr);
      string ret = Marshal.PtrToStringUni(ptr);
      Marshal.FreeCoTaskMem(ptr);
      return ret; 
  }

  public override string GetObjectId() {
      IntPtr ptr = MapApiPINVOKE.AcMapMap_GetObjectId(swigCPtr);
      string ret = Marshal.PtrToStringUni(ptr);
      Marshal.FreeCoTaskMem(ptr);
      return ret; 
  }

  /// <summary>
  /// Passing true to createObject gives the new wrapper ownership of the returned native object.
  /// Each call yields a separate wrapper.
  /// </summary>
  public override OSGeo.MapGuide.MgResourceIdentifier GetMapDefinition() {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetMapDefinition(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgResourceIdentifier)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override string GetMapSRS() {
      IntPtr ptr = MapApiPINVOKE.AcMapMap_GetMapSRS(swigCPtr);
      string ret = Marshal.PtrToStringUni(ptr);
      Marshal.FreeCoTaskMem(ptr);
      return ret; 
  }

  public override OSGeo.MapGuide.MgEnvelope GetMapExtent() {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetMapExtent(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgEnvelope)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Builds a new collection wrapper on every call, so two calls do not return the same managed
  /// object.
  /// </summary>
  public override OSGeo.MapGuide.MgLayerCollection GetLayers() {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetLayers(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgLayerCollection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override OSGeo.MapGuide.MgLayerGroupCollection GetLayerGroups() {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetLayerGroups(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgLayerGroupCollection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override void Create(OSGeo.MapGuide.MgResourceService resourceService, OSGeo.MapGuide.MgResourceIdentifier mapDefinition, string mapName) {
    MapApiPINVOKE.AcMapMap_Create__SWIG_0(swigCPtr, OSGeo.MapGuide.MgResourceService.getCPtr(resourceService), OSGeo.MapGuide.MgResourceIdentifier.getCPtr(mapDefinition), mapName);
  }

  public override void Create(string mapSRS, OSGeo.MapGuide.MgEnvelope mapExtent, string mapName) {
    MapApiPINVOKE.AcMapMap_Create__SWIG_1(swigCPtr, mapSRS, OSGeo.MapGuide.MgEnvelope.getCPtr(mapExtent), mapName);
  }

  public override void Open(OSGeo.MapGuide.MgResourceService resourceService, string mapName) {
    MapApiPINVOKE.AcMapMap_Open(swigCPtr, OSGeo.MapGuide.MgResourceService.getCPtr(resourceService), mapName);
  }

  public override OSGeo.MapGuide.MgPoint GetViewCenter() {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetViewCenter(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgPoint)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Scalar getters return the native value directly, with no wrapping.
  /// </summary>
  public override double GetViewScale() {
    return MapApiPINVOKE.AcMapMap_GetViewScale(swigCPtr);
  }

  public override OSGeo.MapGuide.MgEnvelope GetDataExtent() {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetDataExtent(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgEnvelope)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override int GetDisplayDpi() {
    return MapApiPINVOKE.AcMapMap_GetDisplayDpi(swigCPtr);
  }

  public override int GetDisplayWidth() {
    return MapApiPINVOKE.AcMapMap_GetDisplayWidth(swigCPtr);
  }

  public override int GetDisplayHeight() {
    return MapApiPINVOKE.AcMapMap_GetDisplayHeight(swigCPtr);
  }

  public override int GetFiniteDisplayScaleCount() {
    return MapApiPINVOKE.AcMapMap_GetFiniteDisplayScaleCount(swigCPtr);
  }

  /// <summary>
  /// The index goes to native code unchecked. Valid values presumably run from zero up to
  /// GetFiniteDisplayScaleCount() minus one.
  /// </summary>
  public override double GetFiniteDisplayScaleAt(int index) {
    return MapApiPINVOKE.AcMapMap_GetFiniteDisplayScaleAt(swigCPtr, index);
  }

  public override string GetBackgroundColor() {
      IntPtr ptr = MapApiPINVOKE.AcMapMap_GetBackgroundColor(swigCPtr);
      string ret = Marshal.PtrToStringUni(ptr);
      Marshal.FreeCoTaskMem(ptr);
      return ret; 
  }

  /// <summary>
  /// Returns nothing, whereas ImportLayer hands back the wrapped layer, or null when native code
  /// returns a zero pointer.
  /// </summary>
  public virtual void LoadLayer(string layerFile) {
    MapApiPINVOKE.AcMapMap_LoadLayer(swigCPtr, layerFile);
  }

  public virtual OSGeo.MapGuide.MgLayerBase ImportLayer(string layerFile) {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_ImportLayer(swigCPtr, layerFile);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgLayerBase)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public virtual void SaveLayer(OSGeo.MapGuide.MgLayerBase layer, string layerFile) {
    MapApiPINVOKE.AcMapMap_SaveLayer(swigCPtr, OSGeo.MapGuide.MgLayerBase.getCPtr(layer), layerFile);
  }

  public override string GetName() {
      IntPtr ptr = MapApiPINVOKE.AcMapMap_GetName(swigCPtr);
      string ret = Marshal.PtrToStringUni(ptr);
      Marshal.FreeCoTaskMem(ptr);
      return ret; 
  }

  /// <summary>
  /// The getter and IsSynchronousLoading are separate native calls, so their results come from the
  /// native side rather than a managed field.
  /// </summary>
  public void SetSynchronousLoading(bool bSync) {
    MapApiPINVOKE.AcMapMap_SetSynchronousLoading(swigCPtr, bSync);
  }

  public bool GetSynchronousLoading() {
    return MapApiPINVOKE.AcMapMap_GetSynchronousLoading(swigCPtr);
  }

  public bool IsSynchronousLoading() {
    return MapApiPINVOKE.AcMapMap_IsSynchronousLoading(swigCPtr);
  }

  public void SetName(string mapName) {
    MapApiPINVOKE.AcMapMap_SetName(swigCPtr, mapName);
  }

  /// <summary>
  /// Wraps the current map in a new owning wrapper on each call. GetCurrentMap, by contrast, reuses
  /// cached wrappers.
  /// </summary>
  internal static AcMapMap GetCurrentMapInternal() {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetCurrentMapInternal();
    return (cPtr == IntPtr.Zero) ? null : (AcMapMap)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// layers is the address of a native array of layer pointers, passed as a 64-bit integer, and
  /// length is its element count. AddLayersAsync builds this array.
  /// </summary>
  internal virtual OSGeo.MapGuide.MgAsyncTask AddLayersAsyncInternal(long layers, int length) {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_AddLayersAsyncInternal(swigCPtr, layers, length);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgAsyncTask)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Returns a native value as a long, without wrapping it.
  /// </summary>
  internal long CreateTextLayerInternal(string strFeatureSourceResId, string strQualifiedFeatureClass) {
    return MapApiPINVOKE.AcMapMap_CreateTextLayerInternal(swigCPtr, strFeatureSourceResId, strQualifiedFeatureClass);
  }

  internal static Internal.AcMapLabelInfoCollection GetFeatureLabelFromPointInternal(int screen_x, int screen_y) {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetFeatureLabelFromPointInternal(screen_x, screen_y);
    return (cPtr == IntPtr.Zero) ? null : (Internal.AcMapLabelInfoCollection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Static, so it acts on the given database handle instead of this map.
  /// </summary>
  internal static double GetMetersPerWorldUnitInternal(long database) {
    return MapApiPINVOKE.AcMapMap_GetMetersPerWorldUnitInternal(database);
  }

  internal void CreateUniqueLayerElementInternal(string quadatorLayerName) {
    MapApiPINVOKE.AcMapMap_CreateUniqueLayerElementInternal(swigCPtr, quadatorLayerName);
  }

  internal OSGeo.MapGuide.MgReadOnlyLayerCollection GetLayersForFeatureClassInternal(OSGeo.MapGuide.MgResourceIdentifier pFeatureSourceResId, string strQualifiedFeatureClass) {
    IntPtr cPtr = MapApiPINVOKE.AcMapMap_GetLayersForFeatureClassInternal(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(pFeatureSourceResId), strQualifiedFeatureClass);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgReadOnlyLayerCollection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Nothing here enforces that this call is paired with EndLoadingLayersInternal.
  /// </summary>
  internal void BeginLoadingLayersInternal() {
    MapApiPINVOKE.AcMapMap_BeginLoadingLayersInternal(swigCPtr);
  }

  internal void EndLoadingLayersInternal() {
    MapApiPINVOKE.AcMapMap_EndLoadingLayersInternal(swigCPtr);
  }

  internal void ActivateDrawOrderInternal() {
    MapApiPINVOKE.AcMapMap_ActivateDrawOrderInternal(swigCPtr);
  }

  /// <summary>
  /// Maps native map pointers to their wrappers for GetCurrentMap. Boxed IntPtr keys compare by
  /// value. Entries are never removed in this class.
  /// </summary>
  private static System.Collections.Hashtable g_htCurrentMap = new System.Collections.Hashtable();

  /// <summary>
  /// Every get and set goes to native code through GetName and SetName.
  /// </summary>
  public string Name { get { return GetName(); } set { SetName(value); } }
  
  /// <summary>
  /// Copies each layer's native pointer into an array, in list order. A null element becomes
  /// IntPtr.Zero through getCPtr, and a null list throws at layers.Count.
  /// </summary>
  public virtual OSGeo.MapGuide.MgAsyncTask AddLayersAsync(System.Collections.Generic.List<OSGeo.MapGuide.MgLayerBase> layers)
  {
      var nElements         = layers.Count;
      IntPtr[] arrElements  = new IntPtr[nElements];
      int nIndex = 0;
      foreach(MgLayerBase pLayer in layers)
      {
          arrElements[nIndex++] = OSGeo.MapGuide.MgLayerBase.getCPtr(pLayer);
      }

      // An empty list skips allocation and passes a zero address with length 0.
      if( 0 == nElements )
      {
          return AddLayersAsyncInternal(IntPtr.Zero.ToInt64(), 0);
      }

      MgAsyncTask pTask = null;
      // Allocates one pointer-sized slot per layer; on a 64-bit process, three layers take 24
      // bytes. The finally block frees the buffer as soon as AddLayersAsyncInternal returns or
      // throws, so the buffer is valid only for the duration of that call.
      IntPtr arrMgLayerBasePtrs = Marshal.AllocHGlobal(IntPtr.Size * nElements);
      try
      {
          // Copy the array of IntPtr elements to the unmanaged memory.
          Marshal.Copy(arrElements, 0, arrMgLayerBasePtrs, nElements);
          pTask = AddLayersAsyncInternal(arrMgLayerBasePtrs.ToInt64(), nElements);
      }
      finally
      {
          // Free the unmanaged memory.
          Marshal.FreeHGlobal(arrMgLayerBasePtrs);
      }

      // Null when native code returned a zero task pointer.
      return pTask;
  }

  /// <summary>
  /// Looks up the native current-map pointer in g_htCurrentMap. On a hit, it returns the same
  /// wrapper as before. On a miss, it builds an owning wrapper and stores it.
  /// </summary>
  public static AcMapMap GetCurrentMap()
  {
      AcMapMap objMap     = null;
      IntPtr ptrCurrentmap  = MapApiPINVOKE.AcMapMap_GetCurrentMapInternal();
      if (g_htCurrentMap.Contains(ptrCurrentmap))
      {
          objMap = (AcMapMap)g_htCurrentMap[ptrCurrentmap];
      }
      else
      {        
          // A zero pointer is stored with a null value under IntPtr.Zero. Later calls with no
          // current map then find that entry and return the cached null.
          if (ptrCurrentmap == IntPtr.Zero)  
              objMap    = null;
          else
              objMap      = (AcMapMap)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(ptrCurrentmap), MapApiPINVOKE.getNameSpace(ptrCurrentmap), MapApiPINVOKE.getClassName(ptrCurrentmap), ptrCurrentmap, true);
          g_htCurrentMap[ptrCurrentmap] = objMap;
      }

      return objMap;
  }

}

}
