/*
 * Holds the native settings used when acquiring a feature: Z and M values, arcs and tessellated
 * arcs, the geometry property name, stylized acquisition and polygon inner rings. The public
 * parameterless constructor creates a new native options object and owns it, and Dispose deletes
 * that object when it is owned. Each Get and Set method reads or writes the native object
 * directly, and each property only calls its Get or Set pair, so nothing is cached on the managed
 * side.
 */
namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using MapApiPINVOKE = OSGeo.MapGuide.MapApiPINVOKE;

public class AcMapFeatureAcquisitionOptions : OSGeo.MapGuide.MgGuardDisposable {
  private IntPtr swigCPtr;

  /// <summary>
  /// Adopts an existing native pointer; cMemoryOwn decides whether Dispose later deletes the native
  /// object.
  /// </summary>
  public AcMapFeatureAcquisitionOptions(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapFeatureAcquisitionOptionsToMgGuardDisposable(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  /// <summary>
  /// A null wrapper gives IntPtr.Zero, which is how a null options argument reaches the acquisition
  /// calls.
  /// </summary>
  public static new IntPtr getCPtr(AcMapFeatureAcquisitionOptions obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }
  
  ~AcMapFeatureAcquisitionOptions() {
    Dispose();
  }
  
  public override void Dispose() {
    // Only an owned, nonzero pointer is deleted, and the flag is cleared first so the delete
    // cannot run a second time through this test.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      
      MapApiPINVOKE.delete_AcMapFeatureAcquisitionOptions(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  /// <summary>
  /// Creates a native options object with whatever defaults the native side sets, and takes
  /// ownership of it.
  /// </summary>
  public AcMapFeatureAcquisitionOptions() : this(MapApiPINVOKE.new_AcMapFeatureAcquisitionOptions(), true) {
  }

  public bool GetHasZ() {
    bool result = MapApiPINVOKE.AcMapFeatureAcquisitionOptions_GetHasZ(swigCPtr);
    return result;
  }

  public void SetHasZ(bool bHasZ) {
    MapApiPINVOKE.AcMapFeatureAcquisitionOptions_SetHasZ(swigCPtr, bHasZ);
  }

  public bool GetHasM() {
    bool result = MapApiPINVOKE.AcMapFeatureAcquisitionOptions_GetHasM(swigCPtr);
    return result;
  }

  public void SetHasM(bool bHasM) {
    MapApiPINVOKE.AcMapFeatureAcquisitionOptions_SetHasM(swigCPtr, bHasM);
  }

  public bool GetAllowArcs() {
    bool result = MapApiPINVOKE.AcMapFeatureAcquisitionOptions_GetAllowArcs(swigCPtr);
    return result;
  }

  public void SetAllowArcs(bool bAllowArcs) {
    MapApiPINVOKE.AcMapFeatureAcquisitionOptions_SetAllowArcs(swigCPtr, bAllowArcs);
  }

  public bool GetAllowTessellatedArcs() {
    bool result = MapApiPINVOKE.AcMapFeatureAcquisitionOptions_GetAllowTessellatedArcs(swigCPtr);
    return result;
  }

  public void SetAllowTessellatedArcs(bool bAllowTessellatedArcs) {
    MapApiPINVOKE.AcMapFeatureAcquisitionOptions_SetAllowTessellatedArcs(swigCPtr, bAllowTessellatedArcs);
  }

  /// <summary>
  /// The native call returns a UTF-16 buffer that this method must release. It copies the buffer
  /// into a managed string first and frees it with FreeCoTaskMem afterwards, so the copy must stay
  /// ahead of the free. A zero pointer yields null, and FreeCoTaskMem ignores a zero pointer.
  /// </summary>
  public string GetGeometryPropertyName() {
    IntPtr cPtr = MapApiPINVOKE.AcMapFeatureAcquisitionOptions_GetGeometryPropertyName(swigCPtr);
    string ret = Marshal.PtrToStringUni(cPtr);
    Marshal.FreeCoTaskMem(cPtr);
    return ret;
  }

  public void SetGeometryPropertyName(string geomName) {
    MapApiPINVOKE.AcMapFeatureAcquisitionOptions_SetGeometryPropertyName(swigCPtr, geomName);
  }

  public bool GetAcquireStylized() {
    bool result = MapApiPINVOKE.AcMapFeatureAcquisitionOptions_GetAcquireStylized(swigCPtr);
    return result;
  }

  public void SetAcquireStylized(bool bAcquireStylized) {
    MapApiPINVOKE.AcMapFeatureAcquisitionOptions_SetAcquireStylized(swigCPtr, bAcquireStylized);
  }

  public bool GetAllowPolygonInnerRings() {
    bool result = MapApiPINVOKE.AcMapFeatureAcquisitionOptions_GetAllowPolygonInnerRings(swigCPtr);
    return result;
  }

  public void SetAllowPolygonInnerRings(bool bAllowRings) {
    MapApiPINVOKE.AcMapFeatureAcquisitionOptions_SetAllowPolygonInnerRings(swigCPtr, bAllowRings);
  }

  public override int GetClassId() {
    int result = MapApiPINVOKE.AcMapFeatureAcquisitionOptions_GetClassId(swigCPtr);
    return result;
  }

  /// <summary>
  /// Every read or write of these properties is a native call, so reading HasZ twice queries the
  /// native object twice.
  /// </summary>
  public bool HasZ {
    get { return GetHasZ(); }
    set { SetHasZ(value); }
  }

  public bool HasM {
    get { return GetHasM(); }
    set { SetHasM(value); }
  }

  public bool AllowArcs {
    get { return GetAllowArcs(); }
    set { SetAllowArcs(value); }
  }

  public bool AllowTessellatedArcs {
    get { return GetAllowTessellatedArcs(); }
    set { SetAllowTessellatedArcs(value); }
  }

  /// <summary>
  /// Each read allocates a native string and frees it again through GetGeometryPropertyName.
  /// </summary>
  public string GeometryPropertyName {
    get { return GetGeometryPropertyName(); }
    set { SetGeometryPropertyName(value); }
  }

  public bool AcquireStylized {
    get { return GetAcquireStylized(); }
    set { SetAcquireStylized(value); }
  }

  public bool AllowPolygonInnerRings {
    get { return GetAllowPolygonInnerRings(); }
    set { SetAllowPolygonInnerRings(value); }
  }

}

}
