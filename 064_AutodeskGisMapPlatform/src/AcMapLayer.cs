/*
 * Wraps a native map layer object behind a managed layer type. Each method passes the stored
 * native pointer to a matching MapApiPINVOKE entry point and converts the result back. Returned
 * pointers become managed wrappers through createObject, which picks the wrapper type from the
 * native class id, namespace and class name and gives that wrapper ownership of the native memory.
 * A zero pointer becomes null. Strings come back as UTF-16 buffers that are copied and then freed
 * here, and Dispose releases the native layer once, with the finalizer using the same path.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Each level of the wrapper hierarchy keeps its own private native pointer. The base gets the
/// pointer converted by AcMapLayerToMgLayerBase, while this class keeps the original one for the
/// layer-specific entry points.
/// </summary>
public class AcMapLayer : MgLayerBase {
  private IntPtr swigCPtr;

  /// <summary>
  /// cMemoryOwn says whether this wrapper must delete the native layer, and it is handed to the
  /// base constructor together with the converted pointer.
  /// </summary>
  public AcMapLayer(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapLayerToMgLayerBase(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  /// <summary>
  /// Zero pointer and no ownership, so Dispose on such an instance deletes nothing at this level.
  /// </summary>
  protected AcMapLayer() : this(IntPtr.Zero, false) {
  }

  /// <summary>
  /// Runs the same Dispose path when the object is collected without an explicit Dispose call.
  /// </summary>
  ~AcMapLayer() {
    Dispose();
  }

  public override void Dispose() {
    // The delete happens only for an owned, non-zero pointer. The inherited ownership flag is
    // cleared before deleting, so a repeated Dispose, such as the finalizer's, cannot delete the
    // same native layer twice at this level.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapLayer(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    // After Dispose the finalizer is no longer needed. swigCPtr is now zero, so any later call on
    // this wrapper passes a zero pointer to the native side.
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  /// <summary>
  /// Used when a layer is passed as an argument; a null reference maps to IntPtr.Zero.
  /// </summary>
  public static IntPtr getCPtr(AcMapLayer obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Builds the native layer from a layer definition resource through the resource service. Null
  /// arguments reach the native call as zero pointers via getCPtr.
  /// </summary>
  public static AcMapLayer Create(MgResourceIdentifier layerDefinition, MgResourceService resourceService) {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_Create(MgResourceIdentifier.getCPtr(layerDefinition), MgResourceService.getCPtr(resourceService));
    // The cast throws InvalidCastException if createObject yields a wrapper that is not an
    // AcMapLayer. The result owns its native object, so callers should dispose it.
    return (cPtr == IntPtr.Zero) ? null : (AcMapLayer)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override void SetVisible(bool bVisible) {
    MapApiPINVOKE.AcMapLayer_SetVisible(swigCPtr, bVisible);
  }

  public override bool IsVisible() {
    bool ret = MapApiPINVOKE.AcMapLayer_IsVisible(swigCPtr);
    return ret;
  }

  public override void SetName(string layerName) {
    MapApiPINVOKE.AcMapLayer_SetName(swigCPtr, layerName);
    // After the native layer is updated, the base implementation runs with the same name, so the
    // base side also receives the new name.
    base.SetName(layerName);
  }

  public override void ForceRefresh() {
    // Parameterless refresh; the overload that takes feature ids uses a separate native entry
    // point.
    MapApiPINVOKE.AcMapLayer_ForceRefresh__SWIG_0(swigCPtr);
  }

  public virtual void ZoomToLayer() {
    MapApiPINVOKE.AcMapLayer_ZoomToLayer(swigCPtr);
  }

  public virtual MgEnvelope GetExtents() {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_GetExtents(swigCPtr);
    // Returns a new owning wrapper on each call, or null when the native side returns a zero
    // pointer.
    return (cPtr == IntPtr.Zero) ? null : (MgEnvelope)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public MgSpatialContextReader GetSpatialContext() {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_GetSpatialContext(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (MgSpatialContextReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override MgClassDefinition GetClassDefinition() {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_GetClassDefinition(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (MgClassDefinition)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override MgFeatureReader SelectFeatures(MgFeatureQueryOptions options) {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_SelectFeatures(swigCPtr, MgFeatureQueryOptions.getCPtr(options));
    return (cPtr == IntPtr.Zero) ? null : (MgFeatureReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override MgDataReader SelectAggregate(MgFeatureAggregateOptions options) {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_SelectAggregate(swigCPtr, MgFeatureAggregateOptions.getCPtr(options));
    return (cPtr == IntPtr.Zero) ? null : (MgDataReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override MgPropertyCollection UpdateFeatures(MgFeatureCommandCollection commands) {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_UpdateFeatures(swigCPtr, MgFeatureCommandCollection.getCPtr(commands));
    return (cPtr == IntPtr.Zero) ? null : (MgPropertyCollection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public virtual void SetEditMode(int editMode) {
    MapApiPINVOKE.AcMapLayer_SetEditMode(swigCPtr, editMode);
  }

  /// <summary>
  /// Property form of GetEditMode and SetEditMode. Each access is a native call, and the int is
  /// passed through unchecked.
  /// </summary>
  public int EditMode { get{ return GetEditMode(); } set { SetEditMode(value); } }
  public virtual int GetEditMode() {
    int ret = MapApiPINVOKE.AcMapLayer_GetEditMode(swigCPtr);
    return ret;
  }

  /// <summary>
  /// Null options become a zero pointer through getCPtr.
  /// </summary>
  public virtual void SaveFeatureChanges(MgFeatureQueryOptions options) {
    MapApiPINVOKE.AcMapLayer_SaveFeatureChanges(swigCPtr, MgFeatureQueryOptions.getCPtr(options));
  }

  public virtual MgFeatureReader GetLockedFeatures() {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_GetLockedFeatures(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (MgFeatureReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public virtual void DiscardFeatureChanges() {
    MapApiPINVOKE.AcMapLayer_DiscardFeatureChanges(swigCPtr);
  }

  public virtual MgBatchPropertyCollection GetIdsOfEditSetFeatures() {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_GetIdsOfEditSetFeatures(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (MgBatchPropertyCollection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public virtual void SetFeatureClassName(string featureClass) {
    MapApiPINVOKE.AcMapLayer_SetFeatureClassName(swigCPtr, featureClass);
  }

  public virtual bool IsCached() {
    bool ret = MapApiPINVOKE.AcMapLayer_IsCached(swigCPtr);
    return ret;
  }

  public virtual void CreateCache() {
    MapApiPINVOKE.AcMapLayer_CreateCache(swigCPtr);
  }

  public virtual MgFeatureReader GetFeatures(MgBatchPropertyCollection pFeatureIds) {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_GetFeatures(swigCPtr, MgBatchPropertyCollection.getCPtr(pFeatureIds));
    return (cPtr == IntPtr.Zero) ? null : (MgFeatureReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public virtual void SetFeatureVisibility(MgSelectionBase pSelection, bool bVisible) {
    MapApiPINVOKE.AcMapLayer_SetFeatureVisibility(swigCPtr, MgSelectionBase.getCPtr(pSelection), bVisible);
  }

  public override bool GetExpandInLegend() {
    bool ret = MapApiPINVOKE.AcMapLayer_GetExpandInLegend(swigCPtr);
    return ret;
  }

  public bool ExpandInLegend { get{ return GetExpandInLegend(); } set { SetExpandInLegend(value); } }
  public virtual void SetExpandInLegend(bool expand) {
    MapApiPINVOKE.AcMapLayer_SetExpandInLegend(swigCPtr, expand);
  }

  public override void SetLayerDefinition(MgResourceIdentifier layerDefinition, MgResourceService resourceService) {
    MapApiPINVOKE.AcMapLayer_SetLayerDefinition(swigCPtr, MgResourceIdentifier.getCPtr(layerDefinition), MgResourceService.getCPtr(resourceService));
  }

  /// <summary>
  /// A null id collection is passed as a zero pointer; it does not fall back to the parameterless
  /// overload.
  /// </summary>
  public virtual void ForceRefresh(MgBatchPropertyCollection pFeatureIds) {
    MapApiPINVOKE.AcMapLayer_ForceRefresh__SWIG_1(swigCPtr, MgBatchPropertyCollection.getCPtr(pFeatureIds));
  }

  /// <summary>
  /// Passes the native object behind orientationProps to the layer. This call leaves the ownership
  /// flag of orientationProps unchanged.
  /// </summary>
  internal void SetOrientationPropertiesInternal(Internal.AcMapLayerOrientationProperties orientationProps) {
    MapApiPINVOKE.AcMapLayer_SetOrientationPropertiesInternal(swigCPtr, Internal.AcMapLayerOrientationProperties.getCPtr(orientationProps));
  }

  internal Internal.AcMapLayerOrientationProperties GetOrientationPropertiesInternal() {
     IntPtr cPtr = MapApiPINVOKE.AcMapLayer_GetOrientationPropertiesInternal(swigCPtr);
    // Each call returns a new owning wrapper that should be disposed; a zero pointer yields null.
    return (cPtr == IntPtr.Zero) ? null : (Internal.AcMapLayerOrientationProperties)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  internal void CreateMTextForLabelsInternal(long quadatorLayerId, bool bDoLabelsWithinView) {
    MapApiPINVOKE.AcMapLayer_CreateMTextForLabelsInternal(swigCPtr, quadatorLayerId, bDoLabelsWithinView);
  }

  internal bool AreLabelsDefinedInternal() {
    bool ret = MapApiPINVOKE.AcMapLayer_AreLabelsDefinedInternal(swigCPtr);
    return ret;
  }

  internal void CreateAnnotativeTextForLabelsInternal(string targetFeatureSource, string selectedSchema, string targetFeatureClass, bool doLabelsWithinView) {
    MapApiPINVOKE.AcMapLayer_CreateAnnotativeTextForLabelsInternal(swigCPtr, targetFeatureSource, selectedSchema, targetFeatureClass, doLabelsWithinView);
  }

  internal void SetMTextLabelInternal(long mtextId, int featureId) {
    MapApiPINVOKE.AcMapLayer_SetMTextLabelInternal(swigCPtr, mtextId, featureId);
  }

  internal bool IsTextLayerInternal() {
    bool ret = MapApiPINVOKE.AcMapLayer_IsTextLayerInternal(swigCPtr);
    return ret;
  }

  internal bool HasEditedLabelsInternal() {
    bool ret = MapApiPINVOKE.AcMapLayer_HasEditedLabelsInternal(swigCPtr);
    return ret;
  }

  /// <summary>
  /// Despite the Set prefix, this returns the native bool result to the caller.
  /// </summary>
  internal bool SetLayerReadOnlyInternal() {
    bool ret = MapApiPINVOKE.AcMapLayer_SetLayerReadOnlyInternal(swigCPtr);
    return ret;
  }

  internal bool IsLayerReadOnlyInternal() {
    bool ret = MapApiPINVOKE.AcMapLayer_IsLayerReadOnlyInternal(swigCPtr);
    return ret;
  }

  internal virtual void SetOrderInternal(int value) {
    MapApiPINVOKE.AcMapLayer_SetOrderInternal(swigCPtr, value);
  }

  internal virtual int GetOrderInternal() {
    int ret = MapApiPINVOKE.AcMapLayer_GetOrderInternal(swigCPtr);
    return ret;
  }

  /// <summary>
  /// The native side must return a buffer from the COM task allocator, because it is freed with
  /// FreeCoTaskMem right after being copied.
  /// </summary>
  internal virtual string GetLayerDefinitionXMLInternal() {
     IntPtr p = MapApiPINVOKE.AcMapLayer_GetLayerDefinitionXMLInternal(swigCPtr);
     // PtrToStringUni copies up to the first null character. A zero pointer gives null, and
     // freeing a zero pointer does nothing.
     string ret = Marshal.PtrToStringUni( p );
     Marshal.FreeCoTaskMem( p );
    return ret;
  }

}

}
