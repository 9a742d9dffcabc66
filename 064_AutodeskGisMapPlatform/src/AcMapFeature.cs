/*
 * Wraps a native map feature (its class definition, property values and identity) in a managed
 * object that either adopts an existing native pointer or creates a new feature and owns it.
 * Dispose deletes an owned pointer once and then calls the base class. Each getter asks the native
 * side for one part and wraps the returned pointer in a new managed object.
 */
namespace Autodesk.Gis.Map.Platform {
using System;
using MapApiPINVOKE = OSGeo.MapGuide.MapApiPINVOKE;

public class AcMapFeature : OSGeo.MapGuide.MgGuardDisposable {
  private IntPtr swigCPtr;

  public AcMapFeature(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapFeatureToMgGuardDisposable(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  /// <summary>
  /// A null wrapper gives IntPtr.Zero, so a null argument reaches native calls as a zero pointer.
  /// </summary>
  public static new IntPtr getCPtr(AcMapFeature obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }
  
  /// <summary>
  /// Wraps a zero, unowned pointer, so Dispose has nothing native to delete for this instance.
  /// </summary>
  protected AcMapFeature() : this(IntPtr.Zero, false) {
  }

  ~AcMapFeature() {
    Dispose();
  }
  
  public override void Dispose() {
    // Clearing swigCMemOwn before the delete means a later pass through this test sees the object
    // as unowned and skips the native delete.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      
      MapApiPINVOKE.delete_AcMapFeature(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public AcMapFeature(OSGeo.MapGuide.MgClassDefinition classDefinition, OSGeo.MapGuide.MgPropertyCollection properties, AcMapIdentityCollection identity) : this(MapApiPINVOKE.new_AcMapFeature(OSGeo.MapGuide.MgClassDefinition.getCPtr(classDefinition), OSGeo.MapGuide.MgPropertyCollection.getCPtr(properties), AcMapIdentityCollection.getCPtr(identity)), true) {
  }

  public OSGeo.MapGuide.MgClassDefinition GetClassDefinition() {
    IntPtr cPtr = MapApiPINVOKE.AcMapFeature_GetClassDefinition(swigCPtr);
    // A zero pointer becomes null; otherwise createObject picks the wrapper from the native
    // object's class id, namespace and class name, and the true flag gives that new wrapper
    // ownership.
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgClassDefinition)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public OSGeo.MapGuide.MgPropertyCollection GetProperties() {
    IntPtr cPtr = MapApiPINVOKE.AcMapFeature_GetProperties(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgPropertyCollection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public AcMapIdentityCollection GetIdentity() {
    IntPtr cPtr = MapApiPINVOKE.AcMapFeature_GetIdentity(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (AcMapIdentityCollection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override int GetClassId() {
    int result = MapApiPINVOKE.AcMapFeature_GetClassId(swigCPtr);
    return result;
  }

}

}
