/*
 * Wraps native event arguments holding an int id and a layer. The public constructor creates and
 * owns the native object; GetSessionId and GetLayer, and the properties built on them, query it
 * each time. Disposal frees the derived pointer first, then base.Dispose handles the
 * AcMapEventArgs view of the same object.
 */
namespace Autodesk.Gis.Map.Platform {
using System;

using OSGeo.MapGuide;

public class FeatureInstanceRemovedEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public FeatureInstanceRemovedEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.FeatureInstanceRemovedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected FeatureInstanceRemovedEventArgs() : this(IntPtr.Zero, false) {
  }

  ~FeatureInstanceRemovedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_FeatureInstanceRemovedEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(FeatureInstanceRemovedEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Creates and owns the native object; getCPtr turns a null layer into a null pointer.
  /// </summary>
  public FeatureInstanceRemovedEventArgs(int cacheId, AcMapLayer pLayer) : this(MapApiPINVOKE.new_FeatureInstanceRemovedEventArgs(cacheId, AcMapLayer.getCPtr(pLayer)), true) {
  }

  public int GetSessionId() {
    return MapApiPINVOKE.FeatureInstanceRemovedEventArgs_GetSessionId(swigCPtr);
  }

  public AcMapLayer GetLayer() {
    IntPtr cPtr = MapApiPINVOKE.FeatureInstanceRemovedEventArgs_GetLayer(swigCPtr);
    AcMapLayer ret = (cPtr == IntPtr.Zero) ? null : (AcMapLayer)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override int GetClassId() {
    return MapApiPINVOKE.FeatureInstanceRemovedEventArgs_GetClassId(swigCPtr);
  }

  /// <summary>
  /// Each access is a native call; nothing is cached on the managed side.
  /// </summary>
  public int SessionId {
    get { return GetSessionId(); }
  }

  public AcMapLayer Layer {
    get { return GetLayer(); }
  }

}

}
