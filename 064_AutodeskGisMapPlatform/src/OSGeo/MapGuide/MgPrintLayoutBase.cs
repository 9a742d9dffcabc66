/*
 * Base wrapper for a native print layout resource. While it still owns the native object, Dispose
 * clears swigCMemOwn and then throws MethodAccessException, so a later call does not throw;
 * AcMapPrintLayout clears the flag and deletes the object itself first.
 */
using System;

namespace OSGeo.MapGuide {
using System;

public class MgPrintLayoutBase : MgResource {
  private IntPtr swigCPtr;

  public MgPrintLayoutBase(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.MgPrintLayoutBaseToMgResource(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected MgPrintLayoutBase() : this(IntPtr.Zero, false) {
  }

  public override void Dispose() {
    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      throw new System.MethodAccessException("C++ destructor does not have public access");
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(MgPrintLayoutBase obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

}
}
