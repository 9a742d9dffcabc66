/*
 * Wraps a native event-argument object, held as a raw pointer, that reports a layer's cache has
 * started loading and carries the layer name. Adopting a pointer keeps the caller's ownership
 * flag. The string constructor instead builds a native object this wrapper owns, which Dispose
 * deletes before disposing the base.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {

public class LayerCacheLoadingStartedEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public LayerCacheLoadingStartedEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.LayerCacheLoadingStartedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected LayerCacheLoadingStartedEventArgs() : this(IntPtr.Zero, false) {
  }

  ~LayerCacheLoadingStartedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_LayerCacheLoadingStartedEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(LayerCacheLoadingStartedEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public LayerCacheLoadingStartedEventArgs(string name) : this(OSGeo.MapGuide.MapApiPINVOKE.new_LayerCacheLoadingStartedEventArgs(name), true) {
  }

  public string GetLayerName() {
    IntPtr ptr = OSGeo.MapGuide.MapApiPINVOKE.LayerCacheLoadingStartedEventArgs_GetLayerName(swigCPtr);
    // The string is read as UTF-16 and copied, then the native buffer is freed, so each call
    // allocates and releases its own copy.
    string ret = System.Runtime.InteropServices.Marshal.PtrToStringUni(ptr);
    System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr);
    return ret;
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.LayerCacheLoadingStartedEventArgs_GetClassId(swigCPtr);
  }
public string LayerName { get {return GetLayerName();} }
}
}
