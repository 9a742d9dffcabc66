/*
 * Base wrapper for a native map viewport element. Its Dispose throws MethodAccessException if it
 * still owns the native object, so subclasses must clear swigCMemOwn and free the object
 * themselves before calling base.Dispose.
 */
using System;

namespace OSGeo.MapGuide {
using System;

public class MgMapViewportBase : MgPrintLayoutElementBase {
  private IntPtr swigCPtr;

  public MgMapViewportBase(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.MgMapViewportBaseToMgPrintLayoutElementBase(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected MgMapViewportBase() : this(IntPtr.Zero, false) {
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

  public static IntPtr getCPtr(MgMapViewportBase obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

}
}
