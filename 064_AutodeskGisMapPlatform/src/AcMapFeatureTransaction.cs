/*
 * Wraps a native feature transaction as an MgTransaction, so code holding the base type reaches
 * the native Commit, Rollback and feature-source calls through these overrides. Disposal follows
 * the same pattern as the other wrappers: the finalizer calls Dispose, which deletes an owned
 * pointer once and then chains to the base.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
using System;
using OSGeo.MapGuide;

public class AcMapFeatureTransaction : OSGeo.MapGuide.MgTransaction {
  private IntPtr swigCPtr;

  public AcMapFeatureTransaction(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapFeatureTransactionToMgTransaction(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapFeatureTransaction() : this(IntPtr.Zero, false) {
  }

  ~AcMapFeatureTransaction() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapFeatureTransaction(swigCPtr);
    }
    // From here on swigCPtr is zero, and any later Commit or Rollback passes that zero on.
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapFeatureTransaction obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public override void Commit() {
    MapApiPINVOKE.AcMapFeatureTransaction_Commit(swigCPtr);
  }

  public override void Rollback() {
    MapApiPINVOKE.AcMapFeatureTransaction_Rollback(swigCPtr);
  }

  public override OSGeo.MapGuide.MgResourceIdentifier GetFeatureSource() {
    IntPtr tmp = MapApiPINVOKE.AcMapFeatureTransaction_GetFeatureSource(swigCPtr);
    // Zero gives null. Otherwise each call builds a new owning wrapper from the native type
    // information.
    return (tmp == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgResourceIdentifier)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(tmp), MapApiPINVOKE.getNameSpace(tmp), MapApiPINVOKE.getClassName(tmp), tmp, true);
  }

  public virtual bool IsNestedTransaction() {
    return MapApiPINVOKE.AcMapFeatureTransaction_IsNestedTransaction(swigCPtr);
  }
}
}
