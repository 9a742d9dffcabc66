/*
 * Wraps a native map viewport and converts between AutoCAD ObjectId values and the 64-bit integers
 * that the native calls take. The static CreateResourceDefinitionXml overloads pass a viewport
 * entity id, a map and hidden layer names to native code and return the XML it produces as a
 * managed string. GetViewportEntityId does the reverse conversion, from the stored native id back
 * to an ObjectId.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {
using System;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.DatabaseServices;

public class AcMapMapViewport : OSGeo.MapGuide.MgMapViewportBase {
  private IntPtr swigCPtr;

  public AcMapMapViewport(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapMapViewportToMgMapViewportBase(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapMapViewport() : this(IntPtr.Zero, false) {
  }

  ~AcMapMapViewport() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapMapViewport(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapMapViewport obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  internal static string CreateResourceDefinitionXmlInternal(long viewportEntityId, AcMapMap map, OSGeo.MapGuide.MgStringCollection hiddenLayerNames) {
    // The returned UTF-16 buffer is copied into a managed string and then released with
    // FreeCoTaskMem, so this method takes ownership of the native buffer.
    IntPtr ptrStr = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapViewport_CreateResourceDefinitionXmlInternal__SWIG_0(viewportEntityId, AcMapMap.getCPtr(map), OSGeo.MapGuide.MgStringCollection.getCPtr(hiddenLayerNames));
    string ret = Marshal.PtrToStringUni(ptrStr);
    Marshal.FreeCoTaskMem(ptrStr);
    return ret;
  }

  internal static string CreateResourceDefinitionXmlInternal(long viewportEntityId, AcMapMap map, OSGeo.MapGuide.MgStringCollection hiddenLayerNames, int unitCode) {
    IntPtr ptrStr = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapViewport_CreateResourceDefinitionXmlInternal__SWIG_1(viewportEntityId, AcMapMap.getCPtr(map), OSGeo.MapGuide.MgStringCollection.getCPtr(hiddenLayerNames), unitCode);
    string ret = Marshal.PtrToStringUni(ptrStr);
    Marshal.FreeCoTaskMem(ptrStr);
    return ret;
  }

  internal long GetViewportEntityIdInternal() {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapViewport_GetViewportEntityIdInternal(swigCPtr);
  }

  public static string CreateResourceDefinitionXml(ObjectId viewportEntityId, AcMapMap map, OSGeo.MapGuide.MgStringCollection hiddenLayerNames) {
    // OldIdPtr gives the unmanaged id pointer, which is passed on as a 64-bit integer. unitCode is
    // set to 0 through the four-argument internal overload.
    System.IntPtr pUnmanagedId = viewportEntityId.OldIdPtr;
    return Autodesk.Gis.Map.Platform.AcMapMapViewport.CreateResourceDefinitionXmlInternal(pUnmanagedId.ToInt64(), map, hiddenLayerNames, 0);
  }

  public static string CreateResourceDefinitionXml(ObjectId viewportEntityId, AcMapMap map, OSGeo.MapGuide.MgStringCollection hiddenLayerNames, int unitCode) {
    System.IntPtr pUnmanagedId = viewportEntityId.OldIdPtr;
    return Autodesk.Gis.Map.Platform.AcMapMapViewport.CreateResourceDefinitionXmlInternal(pUnmanagedId.ToInt64(), map, hiddenLayerNames, unitCode);
  }

  public ObjectId GetViewportEntityId() {
    // Rebuilds the ObjectId from the stored integer. In a 32-bit process, the IntPtr constructor
    // that takes a long throws OverflowException if the value does not fit.
    System.IntPtr ptr = new System.IntPtr(GetViewportEntityIdInternal());
    return new ObjectId(ptr);
  }

}
}
