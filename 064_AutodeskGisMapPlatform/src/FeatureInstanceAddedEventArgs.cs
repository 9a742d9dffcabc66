/*
 * Wraps native event arguments that carry an int id and a layer: the public constructor passes
 * both to native code, and SessionId and Layer read them back through native calls. The base class
 * holds the pointer converted to AcMapEventArgs, and Dispose releases this pointer before the
 * base's.
 */
namespace Autodesk.Gis.Map.Platform {
using System;

using OSGeo.MapGuide;

public class FeatureInstanceAddedEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public FeatureInstanceAddedEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.FeatureInstanceAddedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected FeatureInstanceAddedEventArgs() : this(IntPtr.Zero, false) {
  }

  ~FeatureInstanceAddedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_FeatureInstanceAddedEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(FeatureInstanceAddedEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// The layer is passed by its native pointer; a null layer becomes a null pointer.
  /// </summary>
  public FeatureInstanceAddedEventArgs(int cacheId, AcMapLayer pLayer) : this(MapApiPINVOKE.new_FeatureInstanceAddedEventArgs(cacheId, AcMapLayer.getCPtr(pLayer)), true) {
  }

  public int GetSessionId() {
    return MapApiPINVOKE.FeatureInstanceAddedEventArgs_GetSessionId(swigCPtr);
  }

  public AcMapLayer GetLayer() {
    IntPtr cPtr = MapApiPINVOKE.FeatureInstanceAddedEventArgs_GetLayer(swigCPtr);
    AcMapLayer ret = (cPtr == IntPtr.Zero) ? null : (AcMapLayer)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override int GetClassId() {
    return MapApiPINVOKE.FeatureInstanceAddedEventArgs_GetClassId(swigCPtr);
  }

  public int SessionId {
    get { return GetSessionId(); }
  }

  /// <summary>
  /// Each read makes a native call and builds a new wrapper that owns the returned layer pointer,
  /// so two reads give distinct objects.
  /// </summary>
  public AcMapLayer Layer {
    get { return GetLayer(); }
  }

}

}
