using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Platform.Internal {

/// <summary>
/// Arguments of the map's SchemaEditorOpening event: the feature source whose schema editor opens;
/// a handler may cancel the opening with a message or mark it handled. Written from the native
/// entries MapApiPINVOKE declares for it, in the form of the other event argument wrappers.
/// </summary>
public class SchemaEditorOpeningEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  public SchemaEditorOpeningEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.SchemaEditorOpeningEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  public SchemaEditorOpeningEventArgs(MgResourceIdentifier featureSourceId) : this(MapApiPINVOKE.new_SchemaEditorOpeningEventArgs(MgResourceIdentifier.getCPtr(featureSourceId)), true) {
  }

  ~SchemaEditorOpeningEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_SchemaEditorOpeningEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(SchemaEditorOpeningEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public virtual MgResourceIdentifier GetFeatureSourceId() {
    IntPtr cPtr = MapApiPINVOKE.SchemaEditorOpeningEventArgs_GetFeatureSourceId(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (MgResourceIdentifier)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public virtual void SetCanceled(string message) {
    MapApiPINVOKE.SchemaEditorOpeningEventArgs_SetCanceled(swigCPtr, message);
  }

  public virtual bool Canceled() {
    return MapApiPINVOKE.SchemaEditorOpeningEventArgs_Canceled(swigCPtr);
  }

  public virtual string Message() {
    IntPtr p = MapApiPINVOKE.SchemaEditorOpeningEventArgs_Message(swigCPtr);
    string ret = Marshal.PtrToStringUni(p);
    Marshal.FreeCoTaskMem(p);
    return ret;
  }

  public virtual void SetHandled() {
    MapApiPINVOKE.SchemaEditorOpeningEventArgs_SetHandled(swigCPtr);
  }

  public virtual bool Handled() {
    return MapApiPINVOKE.SchemaEditorOpeningEventArgs_Handled(swigCPtr);
  }

  public override int GetClassId() {
    return MapApiPINVOKE.SchemaEditorOpeningEventArgs_GetClassId(swigCPtr);
  }
}

}
