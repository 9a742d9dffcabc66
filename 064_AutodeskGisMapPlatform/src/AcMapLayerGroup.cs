/*
 * Wraps a native layer group in the same way as the layer wrapper. The base gets a pointer
 * converted to its own type, this class keeps the original for group calls, and Dispose deletes
 * the native group only when this wrapper owns it.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

public class AcMapLayerGroup : MgLayerGroup {
  private IntPtr swigCPtr;

  public AcMapLayerGroup(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapLayerGroupToMgLayerGroup(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapLayerGroup() : this(IntPtr.Zero, false) {
  }

  ~AcMapLayerGroup() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapLayerGroup(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapLayerGroup obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Creates a new native group that this wrapper owns and deletes on Dispose.
  /// </summary>
  public AcMapLayerGroup(string groupName) : this(MapApiPINVOKE.new_AcMapLayerGroup(groupName), true) {
  }

  public string Name { get{ return GetName(); } set { SetName(value); } }
  public void SetName(string groupName) {
    MapApiPINVOKE.AcMapLayerGroup_SetName(swigCPtr, groupName);
  }

  public override string GetName() {
     // The name arrives as a UTF-16 buffer that is copied and then freed with FreeCoTaskMem; a
     // zero pointer yields null.
     IntPtr p = MapApiPINVOKE.AcMapLayerGroup_GetName(swigCPtr);
     string ret = Marshal.PtrToStringUni( p );
     Marshal.FreeCoTaskMem( p );
    return ret;
  }

  public override void SetVisible(bool visible) {
    MapApiPINVOKE.AcMapLayerGroup_SetVisible(swigCPtr, visible);
  }

  internal virtual int GetOrderInternal() {
    int ret = MapApiPINVOKE.AcMapLayerGroup_GetOrderInternal(swigCPtr);
    return ret;
  }

}

}
