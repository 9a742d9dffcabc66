/*
 * Wraps native editing event arguments for a grip edit on one feature. It links its own pointer to
 * the AcMapEditingEventArgs base and passes an owned pointer to the delete call once, on Dispose
 * or finalization.
 */
using System;

namespace Autodesk.Gis.Map.Platform.Internal {
using System;
using OSGeo.MapGuide;

public class AcMapGripEditEventArgs : AcMapEditingEventArgs {
  private IntPtr swigCPtr;

  public AcMapGripEditEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapGripEditEventArgsToAcMapEditingEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  /// <summary>
  /// Builds an empty, non-owning wrapper. With a zero pointer, Dispose only clears the field and
  /// chains to the base.
  /// </summary>
  protected AcMapGripEditEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapGripEditEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapGripEditEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapGripEditEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// A null resource or feature arrives natively as IntPtr.Zero. The resulting object is owned by
  /// this wrapper.
  /// </summary>
  public AcMapGripEditEventArgs(MgResourceIdentifier resource, AcMapFeature feature)
    : this(MapApiPINVOKE.new_AcMapGripEditEventArgs(MgResourceIdentifier.getCPtr(resource), AcMapFeature.getCPtr(feature)), true) {
  }

  public override int GetClassId() {
    return MapApiPINVOKE.AcMapGripEditEventArgs_GetClassId(swigCPtr);
  }
}
}
