/*
 * Base wrapper for a native print layout element and parent of MgMapViewportBase. It keeps its own
 * copy of the pointer in swigCPtr, and Dispose throws MethodAccessException instead of deleting
 * while this object still owns the native object.
 */
using System;

namespace OSGeo.MapGuide {
using System;

public class MgPrintLayoutElementBase : MgNamedSerializable {
  private IntPtr swigCPtr;

  public MgPrintLayoutElementBase(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.MgPrintLayoutElementBaseToMgNamedSerializable(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected MgPrintLayoutElementBase() : this(IntPtr.Zero, false) {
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

  public static IntPtr getCPtr(MgPrintLayoutElementBase obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

}
}
