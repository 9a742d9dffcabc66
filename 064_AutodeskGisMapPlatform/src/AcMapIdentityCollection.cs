/*
 * Wraps a native identity collection as an MgPropertyCollection and adds only its own pointer,
 * disposal and class id. All property handling comes from the base class.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
using System;
using OSGeo.MapGuide;

public class AcMapIdentityCollection : OSGeo.MapGuide.MgPropertyCollection {
  private IntPtr swigCPtr;

  public AcMapIdentityCollection(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapIdentityCollectionToMgPropertyCollection(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapIdentityCollection() : this(IntPtr.Zero, false) {
  }

  ~AcMapIdentityCollection() {
    Dispose();
  }

  public override void Dispose() {
    // Only an owned, non-zero pointer goes to the delete call. The flag is cleared first, so
    // repeat calls skip it.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapIdentityCollection(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapIdentityCollection obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Overrides the base so that the id comes from this type's own native call.
  /// </summary>
  public override int GetClassId() {
    return MapApiPINVOKE.AcMapIdentityCollection_GetClassId(swigCPtr);
  }
}
}
