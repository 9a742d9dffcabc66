/*
 * Wraps a native print-layout service base whose native destructor, per the exception text, isn't
 * public, so Dispose throws MethodAccessException for an owned pointer; a wrapper that doesn't own
 * its pointer just drops it and disposes the base.
 */
namespace OSGeo.MapGuide {
using System;

public class MgPrintLayoutServiceBase : MgService {
  private IntPtr swigCPtr;

  public MgPrintLayoutServiceBase(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.MgPrintLayoutServiceBaseToMgService(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected MgPrintLayoutServiceBase() : this(IntPtr.Zero, false) {
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      // The flag is cleared before the throw, so a second Dispose call no longer throws.
      throw new System.MethodAccessException("C++ destructor does not have public access");
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(MgPrintLayoutServiceBase obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }
}

}
