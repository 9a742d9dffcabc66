/*
 * Managed event data for a map change that also carries a new name, backed by a native object
 * reached through swigCPtr. One constructor adopts an existing native pointer and the other
 * creates a native object from a name, a new name and a map. Dispose deletes the native object
 * only when this wrapper owns it.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;

public class AcMapMapChangeEventArgs : AcMapMappingEventArgs {
  private IntPtr swigCPtr;

  /// <summary>
  /// Keeps the pointer as given, while the base class receives the pointer returned by the
  /// conversion call; cMemoryOwn decides whether Dispose deletes the native object.
  /// </summary>
  public AcMapMapChangeEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapMapChangeEventArgsToAcMapMappingEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapMapChangeEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapMapChangeEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapMapChangeEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapMapChangeEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public AcMapMapChangeEventArgs(string name, string newName, AcMapMap pMap) : this(OSGeo.MapGuide.MapApiPINVOKE.new_AcMapMapChangeEventArgs(name, newName, AcMapMap.getCPtr(pMap)), true) {
  }

  public string GetNewName() {
    IntPtr ptrStr = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapChangeEventArgs_GetNewName(swigCPtr);
    // The native buffer is copied into a managed string before FreeCoTaskMem releases it, so the
    // two calls must stay in this order.
    string ret = Marshal.PtrToStringUni(ptrStr);
    Marshal.FreeCoTaskMem(ptrStr);
    return ret;
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapChangeEventArgs_GetClassId(swigCPtr);
  }

  public string NewName { // read-only property
    get {
      return GetNewName();
    }
  }

}
}
