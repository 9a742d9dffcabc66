/*
 * Wraps a native event-arguments object that carries nothing beyond its class id; the public
 * parameterless constructor creates and owns a new native instance.
 */
namespace Autodesk.Gis.Map.Platform {
using System;

using OSGeo.MapGuide;

public class AllLayerLoadingFinishedEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public AllLayerLoadingFinishedEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AllLayerLoadingFinishedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  ~AllLayerLoadingFinishedEventArgs() {
    Dispose();
  }

  /// <summary>
  /// Frees this class's pointer if owned, then lets the base release its converted pointer.
  /// </summary>
  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AllLayerLoadingFinishedEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AllLayerLoadingFinishedEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }
  /// <summary>
  /// Owns the new native object, so Dispose or the finalizer deletes it.
  /// </summary>
  public AllLayerLoadingFinishedEventArgs() : this(MapApiPINVOKE.new_AllLayerLoadingFinishedEventArgs(), true) {
  }
  public override int GetClassId() {
    return MapApiPINVOKE.AllLayerLoadingFinishedEventArgs_GetClassId(swigCPtr);
  }
}
}
