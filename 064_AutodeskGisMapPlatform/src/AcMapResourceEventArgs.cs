/*
 * Wraps a native resource event object that carries one resource identifier. It can adopt an
 * existing native pointer or build and own a new native object from a managed identifier, and
 * Dispose deletes the native object only when owned.
 */
namespace Autodesk.Gis.Map.Platform {
using System;

public class AcMapResourceEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public AcMapResourceEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapResourceEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapResourceEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapResourceEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapResourceEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// getCPtr turns a null resource into IntPtr.Zero, and the true flag makes this wrapper own the
  /// new native object.
  /// </summary>
  public AcMapResourceEventArgs(OSGeo.MapGuide.MgResourceIdentifier resource) : this(OSGeo.MapGuide.MapApiPINVOKE.new_AcMapResourceEventArgs(OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource)), true) {
  }

  public  OSGeo.MapGuide.MgResourceIdentifier GetResourceIdentifier() {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceEventArgs_GetResourceIdentifier(swigCPtr);
    // Each call asks createObject for a new owning wrapper, so every read of the
    // ResourceIdentifier property repeats the native call.
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgResourceIdentifier)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceEventArgs_GetClassId(swigCPtr);
  }
public OSGeo.MapGuide.MgResourceIdentifier ResourceIdentifier { get { return GetResourceIdentifier(); } } 
}

}
