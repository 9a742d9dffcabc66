/*
 * Holds a pointer to a native update-info object and keeps its own ownership flag instead of
 * inheriting one. The class has no finalizer.
 */
using System;

namespace OSGeo.MapGuide {
using System;

public class AcMapFeatureUpdateInfo {
  private IntPtr swigCPtr;
  protected bool swigCMemOwn;

  public AcMapFeatureUpdateInfo(IntPtr cPtr, bool cMemoryOwn) {
    swigCMemOwn = cMemoryOwn;
    swigCPtr = cPtr;
  }

  protected AcMapFeatureUpdateInfo() : this(IntPtr.Zero, false) {
  }

  public virtual void Dispose() {
    // An owned pointer is not deleted here. The flag is cleared and MethodAccessException is
    // thrown before the pointer is zeroed, so a second call takes the non-owning path and clears
    // the pointer.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      throw new MethodAccessException("C++ destructor does not have public access");
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
  }

  public static IntPtr getCPtr(AcMapFeatureUpdateInfo obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }
}
}
