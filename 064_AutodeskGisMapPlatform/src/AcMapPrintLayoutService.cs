/*
 * Wraps the native print-layout service, with a static accessor for the service instance and two
 * operations on a drawing viewport entity. Each public viewport method turns an AutoCAD ObjectId
 * into a 64-bit integer and hands it to an internal method. That method calls the native function
 * and wraps any returned native object in a managed wrapper of its runtime class; a zero result
 * becomes null.
 */
namespace Autodesk.Gis.Map.Platform {
using System;

public class AcMapPrintLayoutService : OSGeo.MapGuide.MgPrintLayoutServiceBase {
  private IntPtr swigCPtr;

  /// <summary>
  /// The base receives the pointer converted to its native base type; this class keeps the original
  /// pointer for its own native calls.
  /// </summary>
  public AcMapPrintLayoutService(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutServiceToMgPrintLayoutServiceBase(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapPrintLayoutService() : this(IntPtr.Zero, false) {
  }

  ~AcMapPrintLayoutService() {
    Dispose();
  }

  public override void Dispose() {
    // Clearing the inherited ownership flag first means the base Dispose, which throws for an
    // owned object, sees this object as not owned.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapPrintLayoutService(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapPrintLayoutService obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public static OSGeo.MapGuide.MgService GetInstance() {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutService_GetInstance();
    // createObject picks the wrapper type from the native object's class id, namespace and class
    // name. The true flag makes the new wrapper own the native object, and the result is cast to
    // the expected type.
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgService)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  internal OSGeo.MapGuide.MgPrintLayoutElementBase CreateMapViewportFromQuadatorViewportInternal(long viewportEntityId,  OSGeo.MapGuide.MgResourceService resourceService,  OSGeo.MapGuide.MgResourceIdentifier viewportResourceId,  OSGeo.MapGuide.MgFeatureService featureService) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutService_CreateMapViewportFromQuadatorViewportInternal(swigCPtr, viewportEntityId, OSGeo.MapGuide.MgResourceService.getCPtr(resourceService), OSGeo.MapGuide.MgResourceIdentifier.getCPtr(viewportResourceId), OSGeo.MapGuide.MgFeatureService.getCPtr(featureService));
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgPrintLayoutElementBase)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  internal OSGeo.MapGuide.MgStringCollection GetResourceIdsFromQuadatorViewportInternal(long viewportEntityId) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutService_GetResourceIdsFromQuadatorViewportInternal(swigCPtr, viewportEntityId);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgStringCollection)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public  OSGeo.MapGuide.MgPrintLayoutElementBase CreateMapViewportFromQuadatorViewport(Autodesk.AutoCAD.DatabaseServices.ObjectId viewportEntityId,  OSGeo.MapGuide.MgResourceService resourceService,  OSGeo.MapGuide.MgResourceIdentifier viewportResourceId,  OSGeo.MapGuide.MgFeatureService featureService) {
      // OldIdPtr.ToInt64 flattens the entity id into the long the native call expects; the other
      // arguments pass through unchanged.
      return CreateMapViewportFromQuadatorViewportInternal(viewportEntityId.OldIdPtr.ToInt64(),resourceService,viewportResourceId,featureService);
    }

  public  OSGeo.MapGuide.MgStringCollection GetResourceIdsFromQuadatorViewport(Autodesk.AutoCAD.DatabaseServices.ObjectId viewportEntityId) {
      return GetResourceIdsFromQuadatorViewportInternal(viewportEntityId.OldIdPtr.ToInt64());
    }

}

}
