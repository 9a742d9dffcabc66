/*
 * Wraps a native event-argument object, held as a raw pointer, that reports a feature instance on
 * a layer is about to change, and exposes its session id and layer. A wrapper either adopts an
 * existing pointer or, through the cacheId and layer constructor, creates a native object it owns.
 * Either way the base class receives the pointer converted to its AcMapEventArgs view. Dispose
 * deletes the native object only when owned, zeroes the pointer and then disposes the base, and
 * the finalizer runs the same path.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
public class FeatureInstanceToBeModifiedEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public FeatureInstanceToBeModifiedEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.FeatureInstanceToBeModifiedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected FeatureInstanceToBeModifiedEventArgs() : this(IntPtr.Zero, false) {
  }

  ~FeatureInstanceToBeModifiedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      // Clearing ownership before the delete means a repeated Dispose skips the native delete.
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_FeatureInstanceToBeModifiedEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(FeatureInstanceToBeModifiedEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public FeatureInstanceToBeModifiedEventArgs(int cacheId, AcMapLayer pLayer) : this(OSGeo.MapGuide.MapApiPINVOKE.new_FeatureInstanceToBeModifiedEventArgs(cacheId, AcMapLayer.getCPtr(pLayer)), true) {
  }

  public int GetSessionId() {
    return OSGeo.MapGuide.MapApiPINVOKE.FeatureInstanceToBeModifiedEventArgs_GetSessionId(swigCPtr);
  }

  public AcMapLayer GetLayer() {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.FeatureInstanceToBeModifiedEventArgs_GetLayer(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (AcMapLayer)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.FeatureInstanceToBeModifiedEventArgs_GetClassId(swigCPtr);
  }
public int SessionId { get {return GetSessionId();} }
public AcMapLayer Layer { get {return GetLayer();} }
}
}
