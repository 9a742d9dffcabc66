/*
 * Hands out native services by an int type and keeps one managed wrapper per type in a static
 * array, so repeated requests for a type return the same object.
 */
namespace Autodesk.Gis.Map.Platform {
using System;

using OSGeo.MapGuide;

public class AcMapServiceFactory {
  private IntPtr swigCPtr;
  protected bool swigCMemOwn;

  public AcMapServiceFactory(IntPtr cPtr, bool cMemoryOwn) {
    swigCMemOwn = cMemoryOwn;
    swigCPtr = cPtr;
  }

  protected AcMapServiceFactory() : this(IntPtr.Zero, false) {
  }

  ~AcMapServiceFactory() {
    Dispose();
  }

  public virtual void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapServiceFactory(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
  }

  public static IntPtr getCPtr(AcMapServiceFactory obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  internal static MgService GetServiceInternal(int serviceType) {
    IntPtr cPtr = MapApiPINVOKE.AcMapServiceFactory_GetServiceInternal(serviceType);
    MgService ret = (cPtr == IntPtr.Zero) ? null : (MgService)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public static MgService GetService(int serviceType) {
    MgService service = null;
    // serviceType indexes a 16-slot array, so only 0 to 15 work; any other value throws
    // IndexOutOfRangeException before any native call. A null result is stored as well, so that
    // type is fetched again on the next request.
    if(!ReferenceEquals(services[serviceType], null)) {
      service = services[serviceType];
    } else {
      service = GetServiceInternal(serviceType);
      services[serviceType] = service;
    }
    return service;
  }

  private static MgService[] services = new MgService[16];

}

}
