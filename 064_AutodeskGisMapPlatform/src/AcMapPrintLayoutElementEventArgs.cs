/*
 * Wraps a native print-layout element event object that carries an element name and the name of
 * its parent. An instance either adopts an existing native pointer or creates and owns a new
 * native object from two strings. The name getters copy native text into managed strings, and
 * Dispose deletes the native object only when this wrapper owns it.
 */
namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;

public class AcMapPrintLayoutElementEventArgs : AcMapEventArgs {
  private IntPtr swigCPtr;

  /// <summary>
  /// The base class receives the pointer converted to its own native type, while this class keeps
  /// the original pointer for its own native calls.
  /// </summary>
  public AcMapPrintLayoutElementEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutElementEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapPrintLayoutElementEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapPrintLayoutElementEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    // The ownership flag is inherited, so clearing it before the delete also stops a repeated
    // Dispose or the base Dispose from freeing the same object again.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapPrintLayoutElementEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapPrintLayoutElementEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public AcMapPrintLayoutElementEventArgs(string name,  string parentName) : this(OSGeo.MapGuide.MapApiPINVOKE.new_AcMapPrintLayoutElementEventArgs(name, parentName), true) {
  }

  public  string GetName() {
    IntPtr ptr = OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutElementEventArgs_GetName(swigCPtr);
    // PtrToStringUni copies the text into a managed string, so the native buffer can be freed
    // right after; a zero pointer yields null.
    string ret = Marshal.PtrToStringUni(ptr);
	Marshal.FreeCoTaskMem(ptr);
	return ret;
  }

  public  string GetParentName() {
    IntPtr ptr = OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutElementEventArgs_GetParentName(swigCPtr);
    string ret = Marshal.PtrToStringUni(ptr);
	Marshal.FreeCoTaskMem(ptr);
	return ret;
  }

  public override int GetClassId() {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutElementEventArgs_GetClassId(swigCPtr);
  }
public string Name { get { return GetName(); } } 
public string ParentName { get { return GetParentName(); } } 
}

}
