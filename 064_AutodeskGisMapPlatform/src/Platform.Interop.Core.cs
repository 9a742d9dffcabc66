/*
 * Wraps native map-platform objects in managed classes: event arguments, asynchronous tasks and a
 * static display-management service. Each derived wrapper keeps its own native pointer and hands
 * its base constructor a pointer converted by a MapApiPINVOKE function, so each level of the
 * hierarchy holds its own view of the same native object. Ownership is tracked by an inherited
 * swigCMemOwn flag. The derived Dispose methods delete the native object when it is owned, clear
 * the flag, zero their pointer and then chain to the base, and finalizers route through the same
 * Dispose. Getters call native code on every use, and native pointers they get back are turned
 * into managed wrappers through createObject.
 */
using System;
using System.Runtime.InteropServices;
namespace Autodesk.Gis.Map.Platform {
/// <summary>
/// Holds the pointer and the ownership flag that the event-argument wrappers below build on;
/// swigCMemOwn is protected so derived Dispose methods can clear it before they chain here.
/// </summary>
public class AcMapEventArgs : OSGeo.MapGuide.ManagedEventArgs {
  /// <summary>
  /// Native pointer as seen through this base type; derived classes keep their own pointer and pass
  /// a converted one to this constructor.
  /// </summary>
  private nint swigCPtr;
  protected bool swigCMemOwn;
  /// <summary>
  /// Stores the pointer without calling native code; cMemoryOwn true means this wrapper is the one
  /// responsible for releasing it.
  /// </summary>
  public AcMapEventArgs(nint cPtr, bool cMemoryOwn) {
    swigCMemOwn = cMemoryOwn;
    swigCPtr = cPtr;
  }
  /// <summary>
  /// When the pointer is nonzero and still owned, the flag is cleared and MethodAccessException is
  /// thrown before the pointer is reset or the base is reached. Derived Dispose methods clear
  /// swigCMemOwn first, so calls arriving through them take the reset-and-chain path instead.
  /// </summary>
  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      throw new System.MethodAccessException("C++ destructor does not have public access");
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }
  /// <summary>
  /// Returns IntPtr.Zero for a null wrapper, so callers can pass optional arguments straight to
  /// native functions.
  /// </summary>
  public static nint getCPtr(AcMapEventArgs obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }
}
}

namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Event arguments that carry an action type, a layer and a handled flag; the command and
/// context-menu argument classes below derive from it.
/// </summary>
public class AcMapActionHandledEventArgs : AcMapEventArgs {
  /// <summary>
  /// Pointer to the native object as this type. It hides the base field, which holds the pointer
  /// after AcMapActionHandledEventArgsToAcMapEventArgs has converted it.
  /// </summary>
  private nint swigCPtr;

  /// <summary>
  /// The conversion runs before this body, so the base receives the converted pointer while this
  /// field keeps cPtr unchanged.
  /// </summary>
  public AcMapActionHandledEventArgs(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapActionHandledEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  /// <summary>
  /// Builds a wrapper with no native object and no ownership, so Dispose skips the native delete.
  /// </summary>
  protected AcMapActionHandledEventArgs() : this(System.IntPtr.Zero, false) {
  }

  /// <summary>
  /// Runs the same Dispose path, so an owned native object is still released if the wrapper was
  /// never disposed explicitly.
  /// </summary>
  ~AcMapActionHandledEventArgs() {
    Dispose();
  }

  /// <summary>
  /// Clearing swigCMemOwn before base.Dispose matters, because the base would otherwise see an
  /// owned nonzero pointer and throw. Zeroing the pointer makes a repeated call skip the delete.
  /// </summary>
  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapActionHandledEventArgs(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapActionHandledEventArgs obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Creates a new native object and passes ownership true, so disposing this wrapper deletes it. A
  /// null layer is sent as IntPtr.Zero through getCPtr.
  /// </summary>
  public AcMapActionHandledEventArgs(int geometryType, AcMapLayer pLayer) : this(MapApiPINVOKE.new_AcMapActionHandledEventArgs(geometryType, AcMapLayer.getCPtr(pLayer)), true) {
  }

  /// <summary>
  /// Each call reads the flag from the native object; nothing is cached on the managed side.
  /// </summary>
  public virtual bool GetHandled() {
    bool ret = MapApiPINVOKE.AcMapActionHandledEventArgs_GetHandled(swigCPtr);
    return ret;
  }

  /// <summary>
  /// Unlike the bool setter on AcMapEditingCloningSupportedEventArgs, this takes no value and
  /// forwards only the pointer.
  /// </summary>
  public virtual void SetHandled() {
    MapApiPINVOKE.AcMapActionHandledEventArgs_SetHandled(swigCPtr);
  }

  public virtual int GetActionType() {
    int ret = MapApiPINVOKE.AcMapActionHandledEventArgs_GetActionType(swigCPtr);
    return ret;
  }

  /// <summary>
  /// A zero native result gives null. Otherwise createObject builds a wrapper from the native class
  /// id, namespace and class name with ownership true, so the returned object's own Dispose handles
  /// the release.
  /// </summary>
  public virtual AcMapLayer GetLayer() {
    System.IntPtr cPtr = MapApiPINVOKE.AcMapActionHandledEventArgs_GetLayer(swigCPtr);
    return (cPtr == System.IntPtr.Zero) ? null : (AcMapLayer)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Replaces the base's constant 0 with the id reported by the native object.
  /// </summary>
  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapActionHandledEventArgs_GetClassId(swigCPtr);
    return ret;
  }

  public int ActionType {
    get {
      return GetActionType();
    }
  }

  /// <summary>
  /// Each read goes through GetLayer, so repeated reads call createObject again rather than
  /// returning one cached wrapper.
  /// </summary>
  public AcMapLayer Layer {
    get {
      return GetLayer();
    }
  }
}
}
namespace OSGeo.MapGuide {

using System;
using System.Runtime.InteropServices;

/// <summary>
/// Managed handle for a native asynchronous task, with status, cancel and wait calls forwarded
/// through this pointer.
/// </summary>
public class MgAsyncTask : MgDisposable {
  private nint swigCPtr;

  public MgAsyncTask(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.MgAsyncTaskToMgDisposable(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected MgAsyncTask() : this(System.IntPtr.Zero, false) {
  }

  ~MgAsyncTask() {
    Dispose();
  }

  /// <summary>
  /// Follows the same order as the event wrappers: delete once when owned, clear the flag, zero the
  /// pointer, then chain to MgDisposable.
  /// </summary>
  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_MgAsyncTask(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(MgAsyncTask obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Queries the native task on every call, so a polling loop sees the current state without any
  /// managed bookkeeping.
  /// </summary>
  public virtual bool IsInProgress() {
    bool ret = MapApiPINVOKE.MgAsyncTask_IsInProgress(swigCPtr);
    return ret;
  }

  public virtual void Cancel() {
    MapApiPINVOKE.MgAsyncTask_Cancel(swigCPtr);
  }

  public virtual void Wait() {
    MapApiPINVOKE.MgAsyncTask_Wait(swigCPtr);
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.MgAsyncTask_GetClassId(swigCPtr);
    return ret;
  }
}
}
namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Layer-loading task that sends IsInProgress, Cancel and Wait to its own native entry points
/// instead of the MgAsyncTask ones. It does not override GetClassId, so that value comes from
/// MgAsyncTask's native call through the converted base pointer.
/// </summary>
public class AcMapAsyncLayerLoadingTask : OSGeo.MapGuide.MgAsyncTask {
  private nint swigCPtr;

  /// <summary>
  /// The base receives the pointer converted by AcMapAsyncLayerLoadingTaskToMgAsyncTask, and
  /// methods this class does not override use that converted pointer.
  /// </summary>
  public AcMapAsyncLayerLoadingTask(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapAsyncLayerLoadingTaskToMgAsyncTask(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapAsyncLayerLoadingTask() : this(System.IntPtr.Zero, false) {
  }

  ~AcMapAsyncLayerLoadingTask() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapAsyncLayerLoadingTask(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapAsyncLayerLoadingTask obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Because these are overrides, code holding an MgAsyncTask reference still reaches the
  /// layer-loading native functions.
  /// </summary>
  public override bool IsInProgress() {
    bool ret = MapApiPINVOKE.AcMapAsyncLayerLoadingTask_IsInProgress(swigCPtr);
    return ret;
  }

  public override void Cancel() {
    MapApiPINVOKE.AcMapAsyncLayerLoadingTask_Cancel(swigCPtr);
  }

  public override void Wait() {
    MapApiPINVOKE.AcMapAsyncLayerLoadingTask_Wait(swigCPtr);
  }
}
}
namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Event arguments that name a bulk command and record whether it was cancelled; only getters are
/// exposed for both values.
/// </summary>
public class AcMapBulkCommandEventArgs : AcMapEventArgs {
  private nint swigCPtr;

  public AcMapBulkCommandEventArgs(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapBulkCommandEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapBulkCommandEventArgs() : this(System.IntPtr.Zero, false) {
  }

  ~AcMapBulkCommandEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapBulkCommandEventArgs(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapBulkCommandEventArgs obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Allocates a native object from the name and cancel flag and takes ownership, so Dispose
  /// deletes it.
  /// </summary>
  public AcMapBulkCommandEventArgs(string name, bool bCommandWasCancelled) : this(MapApiPINVOKE.new_AcMapBulkCommandEventArgs(name, bCommandWasCancelled), true) {
  }

  /// <summary>
  /// The native call returns a UTF-16 buffer. PtrToStringUni copies it into a managed string before
  /// FreeCoTaskMem releases it, and swapping those two steps would read freed memory. A zero
  /// pointer gives null.
  /// </summary>
  public string GetGlobalCmdName() {
    System.IntPtr ptrString = MapApiPINVOKE.AcMapBulkCommandEventArgs_GetGlobalCmdName(swigCPtr);
    string ret = Marshal.PtrToStringUni(ptrString);
    System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptrString);
    return ret;
  }

  public bool GetCommandWasCancelled() {
    bool ret = MapApiPINVOKE.AcMapBulkCommandEventArgs_GetCommandWasCancelled(swigCPtr);
    return ret;
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapBulkCommandEventArgs_GetClassId(swigCPtr);
    return ret;
  }

  /// <summary>
  /// Each read repeats the native call, the copy and the free.
  /// </summary>
  public string GlobalCmdName {
    get {
      return GetGlobalCmdName();
    }
  }

  public bool CommandWasCancelled {
    get {
      return GetCommandWasCancelled();
    }
  }
}
}
namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Event arguments holding a selection that is about to be erased, plus two writable flags: whether
/// a confirmation dialog is shown and whether the erase is prevented.
/// </summary>
public class AcMapBulkFeaturesToBeErasedEventArgs : AcMapEventArgs {
  private nint swigCPtr;
  public AcMapBulkFeaturesToBeErasedEventArgs(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapBulkFeaturesToBeErasedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapBulkFeaturesToBeErasedEventArgs() : this(System.IntPtr.Zero, false) {
  }

  ~AcMapBulkFeaturesToBeErasedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapBulkFeaturesToBeErasedEventArgs(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapBulkFeaturesToBeErasedEventArgs obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Takes ownership of the new native object; the selection is passed by pointer, and null becomes
  /// IntPtr.Zero.
  /// </summary>
  public AcMapBulkFeaturesToBeErasedEventArgs(AcMapSelection featuresToBeErased) : this(MapApiPINVOKE.new_AcMapBulkFeaturesToBeErasedEventArgs(AcMapSelection.getCPtr(featuresToBeErased)), true) {
  }

  /// <summary>
  /// Returns null for a zero native result; otherwise returns a new owning wrapper from
  /// createObject, so each call yields a separate managed object.
  /// </summary>
  public AcMapSelection GetFeaturesToBeErased() {
    System.IntPtr cPtr = MapApiPINVOKE.AcMapBulkFeaturesToBeErasedEventArgs_GetFeaturesToBeErased(swigCPtr);
    return (cPtr == System.IntPtr.Zero) ? null : (AcMapSelection)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public bool GetDisplayConfirmationDialog() {
    bool ret = MapApiPINVOKE.AcMapBulkFeaturesToBeErasedEventArgs_GetDisplayConfirmationDialog(swigCPtr);
    return ret;
  }

  /// <summary>
  /// Writes directly to the native object; no managed copy of the flag exists, so later getter
  /// calls read back what native code holds.
  /// </summary>
  public void SetDisplayConfirmationDialog(bool bNewValue) {
    MapApiPINVOKE.AcMapBulkFeaturesToBeErasedEventArgs_SetDisplayConfirmationDialog(swigCPtr, bNewValue);
  }

  public bool GetPreventEraseOfFeatures() {
    bool ret = MapApiPINVOKE.AcMapBulkFeaturesToBeErasedEventArgs_GetPreventEraseOfFeatures(swigCPtr);
    return ret;
  }

  public void SetPreventEraseOfFeatures(bool bNewValue) {
    MapApiPINVOKE.AcMapBulkFeaturesToBeErasedEventArgs_SetPreventEraseOfFeatures(swigCPtr, bNewValue);
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapBulkFeaturesToBeErasedEventArgs_GetClassId(swigCPtr);
    return ret;
  }

  public AcMapSelection FeaturesToBeErased {
    get {
      return GetFeaturesToBeErased();
    }
  }

  /// <summary>
  /// Both accessors go straight to native code, so a value set here is read back from the native
  /// object, not from a field.
  /// </summary>
  public bool DisplayConfirmationDialog {
    set {
      SetDisplayConfirmationDialog(value);
    }
    get {
      return GetDisplayConfirmationDialog();
    }
  }

  public bool PreventEraseOfFeatures {
    set {
      SetPreventEraseOfFeatures(value);
    }
    get {
      return GetPreventEraseOfFeatures();
    }
  }
}
}
namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Command-invocation variant of the action-handled arguments. It adds only its own constructors,
/// destructor and class id, and inherits the handled flag, action type and layer.
/// </summary>
public class AcMapCommandInvokedEventArgs : AcMapActionHandledEventArgs {
  private nint swigCPtr;
  /// <summary>
  /// The pointer is converted twice: here to AcMapActionHandledEventArgs, and then by that
  /// constructor to AcMapEventArgs. Each level stores its own result.
  /// </summary>
  public AcMapCommandInvokedEventArgs(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapCommandInvokedEventArgsToAcMapActionHandledEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapCommandInvokedEventArgs() : this(System.IntPtr.Zero, false) {
  }

  ~AcMapCommandInvokedEventArgs() {
    Dispose();
  }

  /// <summary>
  /// Deletes through its own native destructor and clears swigCMemOwn first. The parent Dispose
  /// calls that follow therefore find ownership false and only zero their pointers, so the base
  /// never throws on this path.
  /// </summary>
  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapCommandInvokedEventArgs(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapCommandInvokedEventArgs obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Takes ownership of the new native object; pLayer may be null and is then sent as IntPtr.Zero.
  /// </summary>
  public AcMapCommandInvokedEventArgs(int cmdGeometryType, AcMapLayer pLayer) : this(MapApiPINVOKE.new_AcMapCommandInvokedEventArgs(cmdGeometryType, AcMapLayer.getCPtr(pLayer)), true) {
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapCommandInvokedEventArgs_GetClassId(swigCPtr);
    return ret;
  }
}
}
namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Context-menu variant with the same shape as the command-invocation arguments; it differs only in
/// the native functions it calls.
/// </summary>
public class AcMapContextMenuItemEventArgs : AcMapActionHandledEventArgs {
  private nint swigCPtr;

  public AcMapContextMenuItemEventArgs(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapContextMenuItemEventArgsToAcMapActionHandledEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapContextMenuItemEventArgs() : this(System.IntPtr.Zero, false) {
  }

  ~AcMapContextMenuItemEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapContextMenuItemEventArgs(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapContextMenuItemEventArgs obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  public AcMapContextMenuItemEventArgs(int menuGeometryType, AcMapLayer pLayer) : this(MapApiPINVOKE.new_AcMapContextMenuItemEventArgs(menuGeometryType, AcMapLayer.getCPtr(pLayer)), true) {
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapContextMenuItemEventArgs_GetClassId(swigCPtr);
    return ret;
  }
}
}
namespace Autodesk.Gis.Map.Platform.Interop {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Converts between platform maps, groups and layers and display-management ObjectIds through
/// static methods; the instance members only manage the native pointer.
/// </summary>
public class AcMapDisplayManagementService : OSGeo.MapGuide.MgService {
  private nint swigCPtr;

  public AcMapDisplayManagementService(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapDisplayManagementServiceToMgService(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapDisplayManagementService() : this(System.IntPtr.Zero, false) {
  }

  ~AcMapDisplayManagementService() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapDisplayManagementService(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapDisplayManagementService obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// The internal overloads return the native id as a long, and the public methods below wrap it in
  /// an ObjectId.
  /// </summary>
  internal static long GetDMElementFromLayerInternal(OSGeo.MapGuide.MgLayerBase pPlatformLayer) {
    long ret = MapApiPINVOKE.AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_0(OSGeo.MapGuide.MgLayerBase.getCPtr(pPlatformLayer));
    return ret;
  }

  /// <summary>
  /// Looks up by name alone, without naming a map.
  /// </summary>
  internal static long GetDMElementFromLayerInternal(string strPlatformLayer) {
    long ret = MapApiPINVOKE.AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_1(strPlatformLayer);
    return ret;
  }

  internal static long GetDMElementFromLayerInternal(OSGeo.MapGuide.MgMapBase pPlatformMap, string strPlatformLayer) {
    long ret = MapApiPINVOKE.AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_2(OSGeo.MapGuide.MgMapBase.getCPtr(pPlatformMap), strPlatformLayer);
    return ret;
  }

  internal static long GetDMGroupFromGroupInternal(OSGeo.MapGuide.MgLayerGroup pPlatformGroup) {
    long ret = MapApiPINVOKE.AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_0(OSGeo.MapGuide.MgLayerGroup.getCPtr(pPlatformGroup));
    return ret;
  }

  internal static long GetDMGroupFromGroupInternal(string strPlatformGroup) {
    long ret = MapApiPINVOKE.AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_1(strPlatformGroup);
    return ret;
  }

  internal static long GetDMGroupFromGroupInternal(OSGeo.MapGuide.MgMapBase pPlatformMap, string strPlatformGroup) {
    long ret = MapApiPINVOKE.AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_2(OSGeo.MapGuide.MgMapBase.getCPtr(pPlatformMap), strPlatformGroup);
    return ret;
  }

  internal static long GetDMMapFromMapInternal(OSGeo.MapGuide.MgMapBase pPlatformMap) {
    long ret = MapApiPINVOKE.AcMapDisplayManagementService_GetDMMapFromMapInternal(OSGeo.MapGuide.MgMapBase.getCPtr(pPlatformMap));
    return ret;
  }

  /// <summary>
  /// Reverse lookup: a zero native pointer gives null, otherwise createObject builds an owning
  /// MgLayerBase wrapper.
  /// </summary>
  internal static OSGeo.MapGuide.MgLayerBase GetLayerFromDMElementInternal(long dmElementId) {
    System.IntPtr cPtr = MapApiPINVOKE.AcMapDisplayManagementService_GetLayerFromDMElementInternal(dmElementId);
    return (cPtr == System.IntPtr.Zero) ? null : (OSGeo.MapGuide.MgLayerBase)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  internal static OSGeo.MapGuide.MgLayerGroup GetGroupFromDMGroupInternal(long dmGroupId) {
    System.IntPtr cPtr = MapApiPINVOKE.AcMapDisplayManagementService_GetGroupFromDMGroupInternal(dmGroupId);
    return (cPtr == System.IntPtr.Zero) ? null : (OSGeo.MapGuide.MgLayerGroup)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  internal static OSGeo.MapGuide.MgMapBase GetMapFromDMMapInternal(long dmMapId) {
    System.IntPtr cPtr = MapApiPINVOKE.AcMapDisplayManagementService_GetMapFromDMMapInternal(dmMapId);
    return (cPtr == System.IntPtr.Zero) ? null : (OSGeo.MapGuide.MgMapBase)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  internal static void DisableGroupsViewDrawOrderInternal() {
    MapApiPINVOKE.AcMapDisplayManagementService_DisableGroupsViewDrawOrderInternal();
  }

  internal static bool IsEnhancedModeInternal() {
    bool ret = MapApiPINVOKE.AcMapDisplayManagementService_IsEnhancedModeInternal();
    return ret;
  }

  /// <summary>
  /// new IntPtr(long) throws OverflowException in a 32-bit process when the id does not fit. A zero
  /// id yields an ObjectId around IntPtr.Zero.
  /// </summary>
  public static Autodesk.AutoCAD.DatabaseServices.ObjectId GetDMElementFromLayer(OSGeo.MapGuide.MgLayerBase layer) {
    System.IntPtr result = new System.IntPtr(AcMapDisplayManagementService.GetDMElementFromLayerInternal(layer));
    return new Autodesk.AutoCAD.DatabaseServices.ObjectId(result);
  }

  /// <summary>
  /// The Obsolete attribute gives callers a compile-time warning that points them to the
  /// map-plus-name overload.
  /// </summary>
  [Obsolete("Please use GetDMElementFromLayer(MgMapBase, String) method instead")]
  public static Autodesk.AutoCAD.DatabaseServices.ObjectId GetDMElementFromLayer(string layerName) {
    System.IntPtr result = new System.IntPtr(AcMapDisplayManagementService.GetDMElementFromLayerInternal(layerName));
    return new Autodesk.AutoCAD.DatabaseServices.ObjectId(result);
  }


  /// <summary>
  /// Passes the map pointer along with the name; a null map is sent as IntPtr.Zero through getCPtr.
  /// </summary>
  public static Autodesk.AutoCAD.DatabaseServices.ObjectId GetDMElementFromLayer(OSGeo.MapGuide.MgMapBase map, string layerName) {
    System.IntPtr result = new System.IntPtr(AcMapDisplayManagementService.GetDMElementFromLayerInternal(map, layerName));
    return new Autodesk.AutoCAD.DatabaseServices.ObjectId(result);
  }

  public static Autodesk.AutoCAD.DatabaseServices.ObjectId GetDMMapFromMap(OSGeo.MapGuide.MgMapBase map) {
    System.IntPtr result = new System.IntPtr(AcMapDisplayManagementService.GetDMMapFromMapInternal(map));
    return new Autodesk.AutoCAD.DatabaseServices.ObjectId(result);
  }

  public static Autodesk.AutoCAD.DatabaseServices.ObjectId GetDMGroupFromGroup(OSGeo.MapGuide.MgLayerGroup group) {
    System.IntPtr result = new System.IntPtr(AcMapDisplayManagementService.GetDMGroupFromGroupInternal(group));
    return new Autodesk.AutoCAD.DatabaseServices.ObjectId(result);
  }

  [Obsolete("Please use GetDMGroupFromGroup(MgMapBase, String) method instead")]
  public static Autodesk.AutoCAD.DatabaseServices.ObjectId GetDMGroupFromGroup(string groupName) {
    System.IntPtr result = new System.IntPtr(AcMapDisplayManagementService.GetDMGroupFromGroupInternal(groupName));
    return new Autodesk.AutoCAD.DatabaseServices.ObjectId(result);
  }


  public static Autodesk.AutoCAD.DatabaseServices.ObjectId GetDMGroupFromGroup(OSGeo.MapGuide.MgMapBase map, string groupName) {
    System.IntPtr result = new System.IntPtr(AcMapDisplayManagementService.GetDMGroupFromGroupInternal(map, groupName));
    return new Autodesk.AutoCAD.DatabaseServices.ObjectId(result);
  }

  /// <summary>
  /// OldIdPtr.ToInt64 turns the ObjectId back into the long form that the internal lookups take;
  /// the null case is handled by GetLayerFromDMElementInternal.
  /// </summary>
  public static OSGeo.MapGuide.MgLayerBase GetLayerFromDMElement(Autodesk.AutoCAD.DatabaseServices.ObjectId elementId) {
    return AcMapDisplayManagementService.GetLayerFromDMElementInternal(elementId.OldIdPtr.ToInt64());
  }

  /// <summary>
  /// Same conversion as GetLayerFromDMElement, routed to the map lookup; a zero native result gives
  /// null.
  /// </summary>
  public static OSGeo.MapGuide.MgMapBase GetMapFromDMMap(Autodesk.AutoCAD.DatabaseServices.ObjectId mapId) {
    return AcMapDisplayManagementService.GetMapFromDMMapInternal(mapId.OldIdPtr.ToInt64());
  }

  public static OSGeo.MapGuide.MgLayerGroup GetGroupFromDMGroup(Autodesk.AutoCAD.DatabaseServices.ObjectId groupId) {
    return AcMapDisplayManagementService.GetGroupFromDMGroupInternal(groupId.OldIdPtr.ToInt64());
  }

  public static void DisableGroupsViewDrawOrder() {
    AcMapDisplayManagementService.DisableGroupsViewDrawOrderInternal();
  }

  public static bool IsEnhancedMode() {
    return AcMapDisplayManagementService.IsEnhancedModeInternal();
  }
}
}
namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Event arguments with two writable flags, handled and editing-cloning-supported. Unlike the
/// action-handled arguments, the handled flag here is set from an explicit bool.
/// </summary>
public class AcMapEditingCloningSupportedEventArgs : AcMapEventArgs {
  private nint swigCPtr;
  public AcMapEditingCloningSupportedEventArgs(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapEditingCloningSupportedEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  ~AcMapEditingCloningSupportedEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapEditingCloningSupportedEventArgs(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapEditingCloningSupportedEventArgs obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Allocates a native object and takes ownership. This class has no protected empty constructor,
  /// so the pointer constructor is the only other way to build it.
  /// </summary>
  public AcMapEditingCloningSupportedEventArgs() : this(MapApiPINVOKE.new_AcMapEditingCloningSupportedEventArgs(), true) {
  }

  /// <summary>
  /// Non-virtual and unrelated to AcMapActionHandledEventArgs.GetHandled, because this class
  /// derives directly from AcMapEventArgs.
  /// </summary>
  public bool GetHandled() {
    bool ret = MapApiPINVOKE.AcMapEditingCloningSupportedEventArgs_GetHandled(swigCPtr);
    return ret;
  }

  public void SetHandled(bool bNewValue) {
    MapApiPINVOKE.AcMapEditingCloningSupportedEventArgs_SetHandled(swigCPtr, bNewValue);
  }

  public bool GetEditingCloningSupported() {
    bool ret = MapApiPINVOKE.AcMapEditingCloningSupportedEventArgs_GetEditingCloningSupported(swigCPtr);
    return ret;
  }

  public void SetEditingCloningSupported(bool bNewValue) {
    MapApiPINVOKE.AcMapEditingCloningSupportedEventArgs_SetEditingCloningSupported(swigCPtr, bNewValue);
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapEditingCloningSupportedEventArgs_GetClassId(swigCPtr);
    return ret;
  }

  /// <summary>
  /// Both accessors call native code, so a handler's assignment is stored in the native object, not
  /// in a field.
  /// </summary>
  public bool Handled {
    set {
      SetHandled(value);
    }
    get {
      return GetHandled();
    }
  }

  public bool EditingCloningSupported {
    set {
      SetEditingCloningSupported(value);
    }
    get {
      return GetEditingCloningSupported();
    }
  }
}
}
namespace Autodesk.Gis.Map.Platform.Internal {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

/// <summary>
/// Editing event arguments that pair a resource identifier with a feature; both are exposed through
/// getters only.
/// </summary>
public class AcMapEditingEventArgs : AcMapEventArgs {
  private nint swigCPtr;

  public AcMapEditingEventArgs(nint cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapEditingEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapEditingEventArgs() : this(System.IntPtr.Zero, false) {
  }

  ~AcMapEditingEventArgs() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != System.IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapEditingEventArgs(swigCPtr);
    }
    swigCPtr = System.IntPtr.Zero;
    System.GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static nint getCPtr(AcMapEditingEventArgs obj) {
    return (obj == null) ? System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Takes ownership of the new native object; a null resource or feature becomes IntPtr.Zero
  /// through getCPtr.
  /// </summary>
  public AcMapEditingEventArgs(OSGeo.MapGuide.MgResourceIdentifier resource, AcMapFeature feature) : this(MapApiPINVOKE.new_AcMapEditingEventArgs(OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), AcMapFeature.getCPtr(feature)), true) {
  }

  /// <summary>
  /// Each call wraps the native result anew with ownership true; a zero pointer gives null.
  /// </summary>
  public virtual OSGeo.MapGuide.MgResourceIdentifier GetResourceIdentifier() {
    System.IntPtr cPtr = MapApiPINVOKE.AcMapEditingEventArgs_GetResourceIdentifier(swigCPtr);
    return (cPtr == System.IntPtr.Zero) ? null : (OSGeo.MapGuide.MgResourceIdentifier)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Uses the same wrapping as GetResourceIdentifier, cast to AcMapFeature. The cast throws
  /// InvalidCastException if createObject returns another type.
  /// </summary>
  public virtual AcMapFeature GetFeature() {
    System.IntPtr cPtr = MapApiPINVOKE.AcMapEditingEventArgs_GetFeature(swigCPtr);
    return (cPtr == System.IntPtr.Zero) ? null : (AcMapFeature)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override int GetClassId() {
    int ret = MapApiPINVOKE.AcMapEditingEventArgs_GetClassId(swigCPtr);
    return ret;
  }
}
}
