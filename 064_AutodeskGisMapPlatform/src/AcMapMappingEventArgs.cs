/*
 * Wraps native mapping-event arguments that carry a name and a map. An instance either adopts an
 * existing native pointer or creates a new native object it owns from a name and a map.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

public class AcMapMappingEventArgs : AcMapEventArgs {
  internal new IntPtr swigCPtr;

  /// <summary>
  /// Stores the derived pointer and gives the base class the converted one. Unlike AcMapMap,
  /// nothing is registered.
  /// </summary>
  public AcMapMappingEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapMappingEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapMappingEventArgs() : this(IntPtr.Zero, false) {
  }

  ~AcMapMappingEventArgs() {
 	Dispose();
  }

  /// <summary>
  /// Deletes the native arguments only once, and only when they are owned. Clearing swigCMemOwn
  /// makes a second call skip the delete.
  /// </summary>
  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapMappingEventArgs(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapMappingEventArgs obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// A null map is passed to native code as IntPtr.Zero.
  /// </summary>
  public AcMapMappingEventArgs(string name, AcMapMap pmap) : this(MapApiPINVOKE.new_AcMapMappingEventArgs(name, AcMapMap.getCPtr(pmap)), true) {
  }

  public string GetName() {
      IntPtr ptr = MapApiPINVOKE.AcMapMappingEventArgs_GetName(swigCPtr);
      string ret = Marshal.PtrToStringUni(ptr);
      Marshal.FreeCoTaskMem(ptr);
      return ret; 
  }

  /// <summary>
  /// Builds a new owning AcMapMap wrapper on each call, bypassing the cache used by GetCurrentMap.
  /// </summary>
  public AcMapMap GetMap() {
    IntPtr cPtr = MapApiPINVOKE.AcMapMappingEventArgs_GetMap(swigCPtr);
    return (cPtr == IntPtr.Zero) ? null : (AcMapMap)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override int GetClassId() {
    return MapApiPINVOKE.AcMapMappingEventArgs_GetClassId(swigCPtr);
  }

  /// <summary>
  /// Both properties call native code on every read.
  /// </summary>
  public string Name { get { return GetName(); } }
  public AcMapMap Map { get { return GetMap(); } }
 
}

}
