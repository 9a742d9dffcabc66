/*
 * Carries event data about a long transaction, a resource identifier and a transaction name, in a
 * native object and reads them back on demand. Objects built from managed arguments own their
 * native data. Dispose deletes that data once and then passes control to the base event-args
 * wrapper.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

public class AcMapLongTransactionEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public AcMapLongTransactionEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapLongTransactionEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapLongTransactionEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapLongTransactionEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapLongTransactionEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapLongTransactionEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// A null resource reaches the native constructor as a zero pointer, and the new native object is
  /// owned by this wrapper.
  /// </summary>
  public AcMapLongTransactionEventArgs(MgResourceIdentifier resource, string ltName) : this(MapApiPINVOKE.new_AcMapLongTransactionEventArgs(MgResourceIdentifier.getCPtr(resource), ltName), true) {
  }

  public MgResourceIdentifier GetResourceIdentifier() {
     // Each call returns a new owning wrapper that the caller should dispose, or null for a zero
     // pointer.
     IntPtr cPtr = MapApiPINVOKE.AcMapLongTransactionEventArgs_GetResourceIdentifier(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (MgResourceIdentifier)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public string GetLtName() {
     // The name buffer is copied into a managed string and then freed here.
     IntPtr p = MapApiPINVOKE.AcMapLongTransactionEventArgs_GetLtName(swigCPtr);
     string ret = Marshal.PtrToStringUni( p );
     Marshal.FreeCoTaskMem( p );
    return ret;
  }

  /// <summary>
  /// Overrides the base with the class id reported by this native object.
  /// </summary>
  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapLongTransactionEventArgs_GetClassId(swigCPtr);
    return ret;
  }

}

}
