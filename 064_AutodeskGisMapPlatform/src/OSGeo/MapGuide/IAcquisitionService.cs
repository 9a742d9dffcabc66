/*
 * Holds a native pointer and an ownership flag for an acquisition service handle, with no
 * finalizer. Dispose on an owned pointer clears ownership and throws MethodAccessException,
 * leaving the pointer set. Otherwise it zeroes the pointer.
 */
using System;

namespace OSGeo.MapGuide {
public class IAcquisitionService {
  private IntPtr swigCPtr;
  protected bool swigCMemOwn;

  public IAcquisitionService(IntPtr cPtr, bool cMemoryOwn) {
    swigCMemOwn = cMemoryOwn;
    swigCPtr = cPtr;
  }

  protected IAcquisitionService() : this(IntPtr.Zero, false) {
  }

  public virtual void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      throw new MethodAccessException("C++ destructor does not have public access");
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
  }

  public static IntPtr getCPtr(IAcquisitionService obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }
}

}
