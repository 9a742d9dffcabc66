/*
 * Wraps a native event-argument object, held as a raw pointer, that signals a feature instance on
 * a layer is about to be removed, and exposes its session id and layer. Instances adopt a given
 * pointer, or own a new native object built from a cache id and a layer. Either way the base class
 * gets the pointer converted to its AcMapEventArgs view. Dispose frees native memory only for
 * owned objects, then zeroes the pointer and disposes the base, and the finalizer reuses it.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
public class FeatureInstanceToBeRemovedEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public FeatureInstanceToBeRemovedEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.FeatureInstanceToBeRemovedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected FeatureInstanceToBeRemovedEventArgs() : this(IntPtr.Zero, false) {
  }

  ~FeatureInstanceToBeRemovedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_FeatureInstanceToBeRemovedEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(FeatureInstanceToBeRemovedEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public FeatureInstanceToBeRemovedEventArgs(int cacheId, AcMapLayer pLayer) : this(OSGeo.MapGuide.MapApiPINVOKE.new_FeatureInstanceToBeRemovedEventArgs(cacheId, AcMapLayer.getCPtr(pLayer)), true) {
  }

  public int GetSessionId() {
    return OSGeo.MapGuide.MapApiPINVOKE.FeatureInstanceToBeRemovedEventArgs_GetSessionId(swigCPtr);
  }

  public AcMapLayer GetLayer() {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.FeatureInstanceToBeRemovedEventArgs_GetLayer(swigCPtr);
    // A zero native pointer yields null rather than a wrapper.
    return (cPtr == IntPtr.Zero) ? null : (AcMapLayer)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.FeatureInstanceToBeRemovedEventArgs_GetClassId(swigCPtr);
  }
public int SessionId { get {return GetSessionId();} }
public AcMapLayer Layer { get {return GetLayer();} }
}
}
