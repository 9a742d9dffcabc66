/*
 * Event data for a change to a map object, holding a name, a map and an integer of modification
 * bits in a native object reached through swigCPtr. The public constructor creates and owns the
 * native object. The pointer constructor adopts an existing object and owns it only when
 * cMemoryOwn is true, and Dispose deletes it only in that case.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
using System;

public class AcMapMapObjectModifiedEventArgs : AcMapMappingEventArgs {
  private IntPtr swigCPtr;

  public AcMapMapObjectModifiedEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapMapObjectModifiedEventArgsToAcMapMappingEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapMapObjectModifiedEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapMapObjectModifiedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapMapObjectModifiedEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapMapObjectModifiedEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public AcMapMapObjectModifiedEventArgs(string name, AcMapMap pMap, int modificationBits) : this(OSGeo.MapGuide.MapApiPINVOKE.new_AcMapMapObjectModifiedEventArgs(name, AcMapMap.getCPtr(pMap), modificationBits), true) {
  }

  /// <summary>
  /// Reads the modification value from the native object on every call, including calls through
  /// Modification.
  /// </summary>
  public int GetModification() {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapObjectModifiedEventArgs_GetModification(swigCPtr);
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapObjectModifiedEventArgs_GetClassId(swigCPtr);
  }

  public int Modification { // read-only property
    get {
      return GetModification();
    }
  }

}
}
