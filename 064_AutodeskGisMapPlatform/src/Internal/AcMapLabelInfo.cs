/*
 * Exposes a read-only view of a native label record: feature and element ids, position, rotation,
 * text height, text, expression and alignment codes. Each Get method calls MapApiPINVOKE with
 * swigCPtr, and each property just calls its Get method. Every read therefore goes to the native
 * object, and nothing is cached here.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform.Internal {
using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

public class AcMapLabelInfo : OSGeo.MapGuide.MgGuardDisposable {
  private IntPtr swigCPtr;

  public AcMapLabelInfo(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapLabelInfoToMgGuardDisposable(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapLabelInfo() : this(IntPtr.Zero, false) {
  }

  /// <summary>
  /// Because the finalizer goes through Dispose, an owned label that was never disposed explicitly
  /// still reaches the delete call once.
  /// </summary>
  ~AcMapLabelInfo() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapLabelInfo(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapLabelInfo obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public int GetFeatureId() {
    return MapApiPINVOKE.AcMapLabelInfo_GetFeatureId(swigCPtr);
  }

  public double GetX() {
    return MapApiPINVOKE.AcMapLabelInfo_GetX(swigCPtr);
  }

  public double GetY() {
    return MapApiPINVOKE.AcMapLabelInfo_GetY(swigCPtr);
  }

  public double GetRotation() {
    return MapApiPINVOKE.AcMapLabelInfo_GetRotation(swigCPtr);
  }

  public double GetTextHeight() {
    return MapApiPINVOKE.AcMapLabelInfo_GetTextHeight(swigCPtr);
  }

  public string GetText() {
    // The native side returns a UTF-16 buffer. PtrToStringUni copies it into a managed string, or
    // null for a zero pointer, and FreeCoTaskMem then releases the buffer. The returned string
    // therefore does not depend on native memory, and each call fetches and frees a fresh buffer.
    IntPtr pStr = MapApiPINVOKE.AcMapLabelInfo_GetText(swigCPtr);
    string str = Marshal.PtrToStringUni(pStr);
    Marshal.FreeCoTaskMem(pStr);
    return str;
  }

  public long GetElementId() {
    return MapApiPINVOKE.AcMapLabelInfo_GetElementId(swigCPtr);
  }

  public string GetExpr() {
    // Uses the same copy-then-free sequence as GetText.
    IntPtr pStr = MapApiPINVOKE.AcMapLabelInfo_GetExpr(swigCPtr);
    string str = Marshal.PtrToStringUni(pStr);
    Marshal.FreeCoTaskMem(pStr);
    return str;
  }

  /// <summary>
  /// Alignment and text type come back as raw short codes, with no mapping applied here.
  /// </summary>
  public short GetVAlign() {
    return MapApiPINVOKE.AcMapLabelInfo_GetVAlign(swigCPtr);
  }

  public short GetHAlign() {
    return MapApiPINVOKE.AcMapLabelInfo_GetHAlign(swigCPtr);
  }

  public short GetTextType() {
    return MapApiPINVOKE.AcMapLabelInfo_GetTextType(swigCPtr);
  }

  /// <summary>
  /// The properties add no logic of their own, so reading X twice makes two native calls.
  /// </summary>
  public int FeatureId {
    get {
      return GetFeatureId();
    }
  }

  public double X {
    get {
      return GetX();
    }
  }

  public double Y {
    get {
      return GetY();
    }
  }

  public double Rotation {
    get {
      return GetRotation();
    }
  }

  public double TextHeight {
    get {
      return GetTextHeight();
    }
  }

  public string Text {
    get {
      return GetText();
    }
  }

  public long ElementId {
    get {
      return GetElementId();
    }
  }

  public string Expr {
    get {
      return GetExpr();
    }
  }

  public short VAlign {
    get {
      return GetVAlign();
    }
  }

  public short HAlign {
    get {
      return GetHAlign();
    }
  }

  public short TextType {
    get {
      return GetTextType();
    }
  }
}
}
