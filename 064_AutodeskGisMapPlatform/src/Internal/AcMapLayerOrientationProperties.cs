/*
 * Holds a layer's orientation settings (a property name, units, base angle and direction) in a
 * native object that the layer's internal orientation methods send and return. Values are fixed at
 * construction and read back through getters, each of which is a native call, and this wrapper has
 * no setters. The public constructor owns the native object, and Dispose deletes it once.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

public class AcMapLayerOrientationProperties : MgGuardDisposable {
  private IntPtr swigCPtr;

  public AcMapLayerOrientationProperties(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapLayerOrientationPropertiesToMgGuardDisposable(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapLayerOrientationProperties() : this(IntPtr.Zero, false) {
  }

  ~AcMapLayerOrientationProperties() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapLayerOrientationProperties(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapLayerOrientationProperties obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Units and direction are plain ints and the angle is a double, all passed through unchecked; a
  /// null name is marshalled as a null pointer.
  /// </summary>
  public AcMapLayerOrientationProperties(string orientationPropertyName, int orientationUnits, double orientationBaseAngle, int orientationDirection) : this(MapApiPINVOKE.new_AcMapLayerOrientationProperties(orientationPropertyName, orientationUnits, orientationBaseAngle, orientationDirection), true) {
  }

  public string GetOrientationPropertyName() {
     // Copies the UTF-16 name and frees the native buffer; a zero pointer yields null.
     IntPtr p = MapApiPINVOKE.AcMapLayerOrientationProperties_GetOrientationPropertyName(swigCPtr);
     string ret = Marshal.PtrToStringUni( p );
     Marshal.FreeCoTaskMem( p );
    return ret;
  }

  public int GetOrientationUnits() {
    int ret = MapApiPINVOKE.AcMapLayerOrientationProperties_GetOrientationUnits(swigCPtr);
    return ret;
  }

  public double GetOrientationBaseAngle() {
    double ret = MapApiPINVOKE.AcMapLayerOrientationProperties_GetOrientationBaseAngle(swigCPtr);
    return ret;
  }

  public int GetOrientationDirection() {
    int ret = MapApiPINVOKE.AcMapLayerOrientationProperties_GetOrientationDirection(swigCPtr);
    return ret;
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapLayerOrientationProperties_GetClassId(swigCPtr);
    return ret;
  }

}

}
