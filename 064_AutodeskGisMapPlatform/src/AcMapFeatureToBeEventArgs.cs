/*
 * Wraps a native event-argument object for a feature change that has not yet been applied. It
 * keeps that object's pointer in swigCPtr and gives the base class a converted pointer. Each
 * getter and setter passes swigCPtr to MapApiPINVOKE, so the state lives on the native side.
 * Dispose, called directly or by the finalizer, hands an owned pointer to the delete call once.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
using System;
using OSGeo.MapGuide;

public class AcMapFeatureToBeEventArgs : AcMapFeatureEventArgs {
  private IntPtr swigCPtr;

  /// <summary>
  /// The base receives the pointer converted to its own type while swigCPtr keeps the original, and
  /// each class passes its own field to its own native calls.
  /// </summary>
  public AcMapFeatureToBeEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapFeatureToBeEventArgsToAcMapFeatureEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapFeatureToBeEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapFeatureToBeEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    // The flag is cleared before the delete call, so a second Dispose skips the delete, for
    // example the finalizer's after an explicit call.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapFeatureToBeEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapFeatureToBeEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// A null argument reaches the native constructor as IntPtr.Zero through getCPtr. The new object
  /// is owned (true), so Dispose passes it to the delete call.
  /// </summary>
  public AcMapFeatureToBeEventArgs(MgResourceIdentifier resource, AcMapFeature featureOrginal, AcMapFeature featureCurrent, bool isUndoing)
    : this(MapApiPINVOKE.new_AcMapFeatureToBeEventArgs(MgResourceIdentifier.getCPtr(resource), AcMapFeature.getCPtr(featureOrginal), AcMapFeature.getCPtr(featureCurrent), isUndoing), true) {
  }

  public bool GetHandled() {
    return MapApiPINVOKE.AcMapFeatureToBeEventArgs_GetHandled(swigCPtr);
  }

  public void SetHandled() {
    MapApiPINVOKE.AcMapFeatureToBeEventArgs_SetHandled(swigCPtr);
  }

  public bool GetCancelled() {
    return MapApiPINVOKE.AcMapFeatureToBeEventArgs_GetCancelled(swigCPtr);
  }

  public void SetCancelled() {
    MapApiPINVOKE.AcMapFeatureToBeEventArgs_SetCancelled(swigCPtr);
  }

  public bool GetRecordForUndo() {
    return MapApiPINVOKE.AcMapFeatureToBeEventArgs_GetRecordForUndo(swigCPtr);
  }

  public void SetRecordForUndo() {
    MapApiPINVOKE.AcMapFeatureToBeEventArgs_SetRecordForUndo(swigCPtr);
  }

  public AcMapFeature GetOriginalFeature() {
    IntPtr tmp = MapApiPINVOKE.AcMapFeatureToBeEventArgs_GetOriginalFeature(swigCPtr);
    // A zero pointer yields null. Otherwise createObject builds a wrapper from the native class
    // id, namespace and class name with ownership true, so each call returns a new managed object.
    return (tmp == IntPtr.Zero) ? null : (AcMapFeature)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(tmp), MapApiPINVOKE.getNameSpace(tmp), MapApiPINVOKE.getClassName(tmp), tmp, true);
  }

  public override int GetClassId() {
    return MapApiPINVOKE.AcMapFeatureToBeEventArgs_GetClassId(swigCPtr);
  }
}
}
