/*
 * Wraps a native event-argument object, held as a raw pointer, that reports a layer's cache has
 * finished loading and carries the layer name. The string constructor creates a native object this
 * wrapper owns. Dispose deletes it only when owned, zeroes the pointer and disposes the base, and
 * the finalizer calls Dispose.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {

public class LayerCacheLoadingEndedEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public LayerCacheLoadingEndedEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.LayerCacheLoadingEndedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected LayerCacheLoadingEndedEventArgs() : this(IntPtr.Zero, false) {
  }

  ~LayerCacheLoadingEndedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_LayerCacheLoadingEndedEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(LayerCacheLoadingEndedEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public LayerCacheLoadingEndedEventArgs(string name) : this(OSGeo.MapGuide.MapApiPINVOKE.new_LayerCacheLoadingEndedEventArgs(name), true) {
  }

  public string GetLayerName() {
    IntPtr ptr = OSGeo.MapGuide.MapApiPINVOKE.LayerCacheLoadingEndedEventArgs_GetLayerName(swigCPtr);
    // The native buffer is copied into a managed string before FreeCoTaskMem releases it, so
    // reversing these two steps would read freed memory.
    string ret = System.Runtime.InteropServices.Marshal.PtrToStringUni(ptr);
    System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr);
    return ret;
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.LayerCacheLoadingEndedEventArgs_GetClassId(swigCPtr);
  }
public string LayerName { get {return GetLayerName();} }
}
}
