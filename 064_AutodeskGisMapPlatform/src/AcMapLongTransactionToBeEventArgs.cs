/*
 * Extends the long-transaction event data with a handled flag stored in the native object. Code
 * can mark the event through SetHandled and read the flag later through GetHandled. Construction,
 * pointer conversion and Dispose follow the same ownership pattern as the parent wrapper.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
using System;
using OSGeo.MapGuide;

public class AcMapLongTransactionToBeEventArgs : AcMapLongTransactionEventArgs {
  private IntPtr swigCPtr;

  /// <summary>
  /// The parent gets the pointer converted to its own type, while this class keeps the original for
  /// its own calls.
  /// </summary>
  public AcMapLongTransactionToBeEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapLongTransactionToBeEventArgsToAcMapLongTransactionEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapLongTransactionToBeEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapLongTransactionToBeEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapLongTransactionToBeEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapLongTransactionToBeEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public AcMapLongTransactionToBeEventArgs(MgResourceIdentifier resource, string ltName) : this(MapApiPINVOKE.new_AcMapLongTransactionToBeEventArgs(MgResourceIdentifier.getCPtr(resource), ltName), true) {
  }

  public bool GetHandled() {
    bool ret = MapApiPINVOKE.AcMapLongTransactionToBeEventArgs_GetHandled(swigCPtr);
    return ret;
  }

  /// <summary>
  /// Takes no argument, so through this wrapper the flag can only be set, never cleared.
  /// </summary>
  public void SetHandled() {
    MapApiPINVOKE.AcMapLongTransactionToBeEventArgs_SetHandled(swigCPtr);
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapLongTransactionToBeEventArgs_GetClassId(swigCPtr);
    return ret;
  }

}

}
