/*
 * Wraps a native selection object: the constructors build it from a map, optionally seeded with an
 * XML selection string, and both GetSelectedFeatures overrides forward the native pointers and
 * wrap the reader that comes back. The base class holds the same object converted to its own type,
 * so Dispose releases this pointer before the base releases its own.
 */
namespace Autodesk.Gis.Map.Platform {
using System;

using OSGeo.MapGuide;

public class AcMapSelection : MgSelectionBase {
  private IntPtr swigCPtr;

  /// <summary>
  /// The base receives the converted pointer, while swigCPtr keeps the original for the calls in
  /// this class.
  /// </summary>
  public AcMapSelection(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapSelectionToMgSelectionBase(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapSelection() : this(IntPtr.Zero, false) {
  }

  ~AcMapSelection() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      // Ownership is cleared before the delete, so a later call, such as from the finalizer,
      // deletes nothing.
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapSelection(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapSelection obj) {
    return ReferenceEquals(obj, null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public AcMapSelection(AcMapMap map) : this(MapApiPINVOKE.new_AcMapSelection__SWIG_0(AcMapMap.getCPtr(map)), true) {
  }

  public AcMapSelection(AcMapMap map, string xmlSelectionString) : this(MapApiPINVOKE.new_AcMapSelection__SWIG_1(AcMapMap.getCPtr(map), xmlSelectionString), true) {
  }

  public override MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, bool mappedOnly) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSelection_GetSelectedFeatures__SWIG_0(swigCPtr, MgLayerBase.getCPtr(layer), featureClass, mappedOnly);
    // A null pointer becomes null; otherwise the native class id and names pick the wrapper type,
    // which then owns the reader.
    MgFeatureReader ret = (cPtr == IntPtr.Zero) ? null : (MgFeatureReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, MgStringCollection propertyNames) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSelection_GetSelectedFeatures__SWIG_1(swigCPtr, MgLayerBase.getCPtr(layer), featureClass, MgStringCollection.getCPtr(propertyNames));
    MgFeatureReader ret = (cPtr == IntPtr.Zero) ? null : (MgFeatureReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

}

}
