/*
 * Declares the managed side of a bridge to native map code. Each static extern method binds
 * through DllImport to one exported C entry point: most are in the AcMapApiStubs library, and the
 * SWIGRegister callback registrations are in AcMapApiEvents. Native objects cross the boundary as
 * IntPtr handles. A new_ entry returns a handle, instance entries take it as their first argument,
 * delete_ entries take it back, and the ...To... entries turn one object pointer into another.
 * Strings go out as UTF-16 pointers through LPWStr marshaling, but most text and objects come back
 * as raw IntPtr values that callers must convert. No entry point is resolved until its method is
 * first called, so a missing library or export shows up as an exception at that call rather than
 * when the type loads.
 */
namespace OSGeo.MapGuide {

using System;
using System.Runtime.InteropServices;

internal partial class MapApiPINVOKE {
  /// <summary>
  /// Static helper instance built by its field initializer during type initialization and shared by
  /// every thread in the process; the class creates it once and never replaces it.
  /// </summary>
  static SWIGExceptionHelper exceptionHelper = new SWIGExceptionHelper(); 

  /// <summary>
  /// Second shared helper, created the same way as exceptionHelper; its behaviour lives entirely in
  /// its own type, and this class only holds the single instance.
  /// </summary>
  static SWIGStringHelper stringHelper = new SWIGStringHelper();

  /// <summary>
  /// Process-wide Hashtable that starts empty when the type is initialized. Hashtable stores keys
  /// and values as object, so readers must cast what they get back. It supports many concurrent
  /// readers with one writer, but several writers at once need outside locking.
  /// </summary>
  protected static System.Collections.Hashtable classMap = new System.Collections.Hashtable();
  /// <summary>
  /// Another shared Hashtable, empty at start and protected static, so derived types can reach it
  /// as well; the same object-typed keys and single-writer rule as classMap apply.
  /// </summary>
  protected static System.Collections.Hashtable classNameMap = new System.Collections.Hashtable();
  /// <summary>
  /// Shared Hashtable, empty at start; like the two tables above it is one instance for the whole
  /// process, not one per object.
  /// </summary>
  protected static System.Collections.Hashtable assemblyNameMap = new System.Collections.Hashtable();
  /// <summary>
  /// Shared Hashtable, empty at start, protected static like the others; entries put here live as
  /// long as the process unless someone removes them, because the table holds strong references to
  /// keys and values.
  /// </summary>
  protected static System.Collections.Hashtable cppToWrappers = new System.Collections.Hashtable();

  /// <summary>
  /// Third helper instance created by a static initializer and held for the life of the process,
  /// alongside exceptionHelper and stringHelper.
  /// </summary>
  static SWIGStandardExceptionHelper standardExceptionHelper = new SWIGStandardExceptionHelper();


  /// <summary>
  /// Builds a native object from two strings and returns its handle as an IntPtr. Each String is
  /// marshaled as a null-terminated UTF-16 pointer, and a null String becomes a null pointer. The
  /// native side must not keep the pointer after the call returns, because the buffer belongs to
  /// the marshaler.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_MgLockFeatures")]
  public static extern IntPtr new_MgLockFeatures([MarshalAs(UnmanagedType.LPWStr)]String jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Takes the handle from new_MgLockFeatures and returns a plain 32-bit int. The meaning of the
  /// number is defined natively, and nothing in this declaration maps it to a named value.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgLockFeatures_GetCommandType")]
  public static extern int MgLockFeatures_GetCommandType(IntPtr jarg1);

  /// <summary>
  /// The class name comes back as a raw IntPtr rather than a String. No return marshaling is
  /// declared, so the runtime neither copies nor frees the text, and the caller must read it from
  /// that pointer.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgLockFeatures_GetFeatureClassName")]
  public static extern IntPtr MgLockFeatures_GetFeatureClassName(IntPtr jarg1);

  /// <summary>
  /// Same return shape as GetFeatureClassName: an unmarshaled IntPtr that the caller turns into
  /// text. A zero IntPtr passed as the handle is sent through unchanged, because there is no
  /// managed check.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgLockFeatures_GetFilterText")]
  public static extern IntPtr MgLockFeatures_GetFilterText(IntPtr jarg1);

  /// <summary>
  /// Passes the handle to the native delete entry. A caller should treat the IntPtr as released
  /// afterwards and not pass it to any other MgLockFeatures entry.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_MgLockFeatures")]
  public static extern void delete_MgLockFeatures(IntPtr jarg1);

  /// <summary>
  /// Same two-string constructor shape as new_MgLockFeatures, bound to a different export; both
  /// strings travel as UTF-16 and null becomes a null pointer.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_MgUnlockFeatures")]
  public static extern IntPtr new_MgUnlockFeatures([MarshalAs(UnmanagedType.LPWStr)]String jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns a 32-bit int read from the native object on every call; the managed side caches
  /// nothing.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgUnlockFeatures_GetCommandType")]
  public static extern int MgUnlockFeatures_GetCommandType(IntPtr jarg1);

  /// <summary>
  /// Returns the name as a raw IntPtr, with no String marshaling on the way back.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgUnlockFeatures_GetFeatureClassName")]
  public static extern IntPtr MgUnlockFeatures_GetFeatureClassName(IntPtr jarg1);

  /// <summary>
  /// Filter text is returned as an IntPtr, like the other text getters in this class.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgUnlockFeatures_GetFilterText")]
  public static extern IntPtr MgUnlockFeatures_GetFilterText(IntPtr jarg1);

  /// <summary>
  /// Hands the handle back to native code; the handle should not be used after this returns.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_MgUnlockFeatures")]
  public static extern void delete_MgUnlockFeatures(IntPtr jarg1);

  /// <summary>
  /// Reads the element count from the native collection on every call; nothing is cached here, so a
  /// count read before Add or RemoveAt is stale after them.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_GetCount")]
  public static extern int MgPrintLayoutElementCollection_GetCount(IntPtr jarg1);

  /// <summary>
  /// First of two GetItem overloads. They are told apart by the numbered suffix because exported C
  /// names cannot be overloaded. This one selects by a 32-bit int and returns an item handle; any
  /// bounds check happens on the native side.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_GetItem__SWIG_0")]
  public static extern IntPtr MgPrintLayoutElementCollection_GetItem__SWIG_0(IntPtr jarg1, int jarg2);

  /// <summary>
  /// String variant of GetItem. A null name is sent as a null pointer, and the native side alone
  /// decides what that or an unknown name returns.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_GetItem__SWIG_1")]
  public static extern IntPtr MgPrintLayoutElementCollection_GetItem__SWIG_1(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Stores an item handle at an int slot. Only the raw pointer crosses, so who owns the item
  /// afterwards follows the native collection's rules, not anything declared here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_SetItem")]
  public static extern void MgPrintLayoutElementCollection_SetItem(IntPtr jarg1, int jarg2, IntPtr jarg3);

  /// <summary>
  /// Appends by handle; returns void, so a rejected item can show up only through whatever error
  /// reporting the native side uses.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_Add")]
  public static extern void MgPrintLayoutElementCollection_Add(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Like SetItem, it takes an int slot plus an item handle, but under a separate export, so the
  /// two calls are not interchangeable.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_Insert")]
  public static extern void MgPrintLayoutElementCollection_Insert(IntPtr jarg1, int jarg2, IntPtr jarg3);

  /// <summary>
  /// Takes only the collection handle and returns nothing; the count read afterwards through
  /// GetCount comes from native state.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_Clear")]
  public static extern void MgPrintLayoutElementCollection_Clear(IntPtr jarg1);

  /// <summary>
  /// The bool result uses default P/Invoke marshaling as a 4-byte Win32 BOOL, so any nonzero value
  /// read back becomes true and only zero becomes false.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_Remove")]
  public static extern bool MgPrintLayoutElementCollection_Remove(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Removes by int slot; unlike Remove, there is no bool result, so the caller learns nothing
  /// about success from the return.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_RemoveAt")]
  public static extern void MgPrintLayoutElementCollection_RemoveAt(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Contains by name. The string overload carries suffix _0, and the handle overload below carries
  /// _1.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_Contains__SWIG_0")]
  public static extern bool MgPrintLayoutElementCollection_Contains__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Contains by item handle; its result is also marshaled as a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_Contains__SWIG_1")]
  public static extern bool MgPrintLayoutElementCollection_Contains__SWIG_1(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Index lookup by name, returned as a 32-bit int; any not-found value is whatever native code
  /// returns.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_IndexOf__SWIG_0")]
  public static extern int MgPrintLayoutElementCollection_IndexOf__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Index lookup by item handle, the _1 partner of the string form above.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollection_IndexOf__SWIG_1")]
  public static extern int MgPrintLayoutElementCollection_IndexOf__SWIG_1(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native collection behind the handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_MgPrintLayoutElementCollection")]
  public static extern void delete_MgPrintLayoutElementCollection(IntPtr jarg1);

  /// <summary>
  /// Returns a 64-bit long rather than an IntPtr. A long is 8 bytes in every process, while an
  /// IntPtr is only 4 bytes in a 32-bit one, so the value keeps all 64 bits either way. Three
  /// overloads follow: _0 takes a handle, _1 a string alone, and _2 a handle plus a string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_0")]
  public static extern long AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_0(IntPtr jarg1);

  /// <summary>
  /// No object handle is passed, so the result depends only on the string and on native state; a
  /// null string is sent as a null pointer.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_1")]
  public static extern long AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_1([MarshalAs(UnmanagedType.LPWStr)]String jarg1);

  /// <summary>
  /// Handle-plus-string form; it is the only one of the three overloads that supplies both.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_2")]
  public static extern long AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_2(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Same three-way overload pattern as GetDMElementFromLayerInternal, again returning a 64-bit
  /// long.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_0")]
  public static extern long AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_0(IntPtr jarg1);

  /// <summary>
  /// String-only overload, the _1 member of the group.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_1")]
  public static extern long AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_1([MarshalAs(UnmanagedType.LPWStr)]String jarg1);

  /// <summary>
  /// Handle-plus-string overload, the _2 member of the group.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_2")]
  public static extern long AcMapDisplayManagementService_GetDMGroupFromGroupInternal__SWIG_2(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Turns a handle into a long. GetMapFromDMMapInternal below takes a long and returns an IntPtr,
  /// so the two declarations have mirror-image types.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetDMMapFromMapInternal")]
  public static extern long AcMapDisplayManagementService_GetDMMapFromMapInternal(IntPtr jarg1);

  /// <summary>
  /// Reverse of the element lookups in type terms: a 64-bit long goes in and an IntPtr handle comes
  /// out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetLayerFromDMElementInternal")]
  public static extern IntPtr AcMapDisplayManagementService_GetLayerFromDMElementInternal(long jarg1);

  /// <summary>
  /// Takes a long and returns an IntPtr handle, like GetLayerFromDMElementInternal.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetGroupFromDMGroupInternal")]
  public static extern IntPtr AcMapDisplayManagementService_GetGroupFromDMGroupInternal(long jarg1);

  /// <summary>
  /// Long-to-handle lookup for maps, mirroring GetDMMapFromMapInternal above.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_GetMapFromDMMapInternal")]
  public static extern IntPtr AcMapDisplayManagementService_GetMapFromDMMapInternal(long jarg1);

  /// <summary>
  /// No arguments and no return value, so the call can only change native state that the signature
  /// does not name; its effect is therefore not tied to any one object handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_DisableGroupsViewDrawOrderInternal")]
  public static extern void AcMapDisplayManagementService_DisableGroupsViewDrawOrderInternal();

  /// <summary>
  /// Parameterless query returning a 4-byte BOOL; every call asks native code again.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementService_IsEnhancedModeInternal")]
  public static extern bool AcMapDisplayManagementService_IsEnhancedModeInternal();

  /// <summary>
  /// Releases a display management service handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapDisplayManagementService")]
  public static extern void delete_AcMapDisplayManagementService(IntPtr jarg1);

  /// <summary>
  /// Builds an event-arguments object from one handle. A plain IntPtr does not keep any managed
  /// object reachable, so if the handle's lifetime is tied to a managed wrapper, that wrapper must
  /// stay alive until the call returns.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapResourceEventArgs")]
  public static extern IntPtr new_AcMapResourceEventArgs(IntPtr jarg1);

  /// <summary>
  /// Returns another handle as an IntPtr; converting or wrapping it is left to the caller.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceEventArgs_GetResourceIdentifier")]
  public static extern IntPtr AcMapResourceEventArgs_GetResourceIdentifier(IntPtr jarg1);

  /// <summary>
  /// Releases the event-arguments object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapResourceEventArgs")]
  public static extern void delete_AcMapResourceEventArgs(IntPtr jarg1);

  /// <summary>
  /// Per-type class id entry returning a 32-bit int. getClassId near the end of this class has the
  /// same return type but is not bound to any one type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceEventArgs_GetClassId")]
  public static extern int AcMapResourceEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Two-part constructor: a UTF-16 name followed by a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapMappingEventArgs")]
  public static extern IntPtr new_AcMapMappingEventArgs([MarshalAs(UnmanagedType.LPWStr)]String jarg1, IntPtr jarg2);

  /// <summary>
  /// Returns the name as a raw IntPtr rather than a String.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMappingEventArgs_GetName")]
  public static extern IntPtr AcMapMappingEventArgs_GetName(IntPtr jarg1);

  /// <summary>
  /// Returns a map handle taken from the event-arguments object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMappingEventArgs_GetMap")]
  public static extern IntPtr AcMapMappingEventArgs_GetMap(IntPtr jarg1);

  /// <summary>
  /// Releases the native mapping event arguments.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapMappingEventArgs")]
  public static extern void delete_AcMapMappingEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this event-arguments type, as a 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMappingEventArgs_GetClassId")]
  public static extern int AcMapMappingEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Extends the mapping constructor shape (string, handle) with a trailing 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapMapObjectModifiedEventArgs")]
  public static extern IntPtr new_AcMapMapObjectModifiedEventArgs([MarshalAs(UnmanagedType.LPWStr)]String jarg1, IntPtr jarg2, int jarg3);

  /// <summary>
  /// Returns the stored modification value as an int; named meanings for it are not declared here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapObjectModifiedEventArgs_GetModification")]
  public static extern int AcMapMapObjectModifiedEventArgs_GetModification(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapMapObjectModifiedEventArgs")]
  public static extern void delete_AcMapMapObjectModifiedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for modified-object event arguments.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapObjectModifiedEventArgs_GetClassId")]
  public static extern int AcMapMapObjectModifiedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Constructor taking a 32-bit int and a handle. GetSessionId below also returns int, so a
  /// session value outside the range −2,147,483,648 to 2,147,483,647 cannot pass through these
  /// signatures.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_FeatureInstanceToBeAddedEventArgs")]
  public static extern IntPtr new_FeatureInstanceToBeAddedEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Returns the int session value for this event-arguments object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeAddedEventArgs_GetSessionId")]
  public static extern int FeatureInstanceToBeAddedEventArgs_GetSessionId(IntPtr jarg1);

  /// <summary>
  /// Returns the layer as an IntPtr handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeAddedEventArgs_GetLayer")]
  public static extern IntPtr FeatureInstanceToBeAddedEventArgs_GetLayer(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_FeatureInstanceToBeAddedEventArgs")]
  public static extern void delete_FeatureInstanceToBeAddedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this event-arguments type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeAddedEventArgs_GetClassId")]
  public static extern int FeatureInstanceToBeAddedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same (int, handle) constructor shape as FeatureInstanceToBeAddedEventArgs, bound to its own
  /// export, so the two cannot be swapped without changing which native type is built.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_FeatureInstanceAddedEventArgs")]
  public static extern IntPtr new_FeatureInstanceAddedEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Session value as a 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceAddedEventArgs_GetSessionId")]
  public static extern int FeatureInstanceAddedEventArgs_GetSessionId(IntPtr jarg1);

  /// <summary>
  /// Layer handle as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceAddedEventArgs_GetLayer")]
  public static extern IntPtr FeatureInstanceAddedEventArgs_GetLayer(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_FeatureInstanceAddedEventArgs")]
  public static extern void delete_FeatureInstanceAddedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for added-feature event arguments.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceAddedEventArgs_GetClassId")]
  public static extern int FeatureInstanceAddedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Third member of the same (int, handle) family, here for the to-be-modified event.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_FeatureInstanceToBeModifiedEventArgs")]
  public static extern IntPtr new_FeatureInstanceToBeModifiedEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Session value as a 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeModifiedEventArgs_GetSessionId")]
  public static extern int FeatureInstanceToBeModifiedEventArgs_GetSessionId(IntPtr jarg1);

  /// <summary>
  /// Layer handle as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeModifiedEventArgs_GetLayer")]
  public static extern IntPtr FeatureInstanceToBeModifiedEventArgs_GetLayer(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_FeatureInstanceToBeModifiedEventArgs")]
  public static extern void delete_FeatureInstanceToBeModifiedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeModifiedEventArgs_GetClassId")]
  public static extern int FeatureInstanceToBeModifiedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same constructor shape, for the modified event.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_FeatureInstanceModifiedEventArgs")]
  public static extern IntPtr new_FeatureInstanceModifiedEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Session value as a 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceModifiedEventArgs_GetSessionId")]
  public static extern int FeatureInstanceModifiedEventArgs_GetSessionId(IntPtr jarg1);

  /// <summary>
  /// Layer handle as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceModifiedEventArgs_GetLayer")]
  public static extern IntPtr FeatureInstanceModifiedEventArgs_GetLayer(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_FeatureInstanceModifiedEventArgs")]
  public static extern void delete_FeatureInstanceModifiedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceModifiedEventArgs_GetClassId")]
  public static extern int FeatureInstanceModifiedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same constructor shape, for the to-be-removed event.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_FeatureInstanceToBeRemovedEventArgs")]
  public static extern IntPtr new_FeatureInstanceToBeRemovedEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Session value as a 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeRemovedEventArgs_GetSessionId")]
  public static extern int FeatureInstanceToBeRemovedEventArgs_GetSessionId(IntPtr jarg1);

  /// <summary>
  /// Layer handle as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeRemovedEventArgs_GetLayer")]
  public static extern IntPtr FeatureInstanceToBeRemovedEventArgs_GetLayer(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_FeatureInstanceToBeRemovedEventArgs")]
  public static extern void delete_FeatureInstanceToBeRemovedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeRemovedEventArgs_GetClassId")]
  public static extern int FeatureInstanceToBeRemovedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Last of the six (int, handle) feature-instance event constructors.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_FeatureInstanceRemovedEventArgs")]
  public static extern IntPtr new_FeatureInstanceRemovedEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Session value as a 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceRemovedEventArgs_GetSessionId")]
  public static extern int FeatureInstanceRemovedEventArgs_GetSessionId(IntPtr jarg1);

  /// <summary>
  /// Layer handle as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceRemovedEventArgs_GetLayer")]
  public static extern IntPtr FeatureInstanceRemovedEventArgs_GetLayer(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_FeatureInstanceRemovedEventArgs")]
  public static extern void delete_FeatureInstanceRemovedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceRemovedEventArgs_GetClassId")]
  public static extern int FeatureInstanceRemovedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Two handles and a bool. The bool is marshaled as a 4-byte BOOL: false is sent as 0 and true as
  /// 1.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapFeatureEventArgs")]
  public static extern IntPtr new_AcMapFeatureEventArgs(IntPtr jarg1, IntPtr jarg2, bool jarg3);

  /// <summary>
  /// Releases the native feature event arguments.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapFeatureEventArgs")]
  public static extern void delete_AcMapFeatureEventArgs(IntPtr jarg1);

  /// <summary>
  /// Returns a resource identifier handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEventArgs_GetResourceIdentifier")]
  public static extern IntPtr AcMapFeatureEventArgs_GetResourceIdentifier(IntPtr jarg1);

  /// <summary>
  /// Returns the feature handle held by the event arguments.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEventArgs_GetFeature")]
  public static extern IntPtr AcMapFeatureEventArgs_GetFeature(IntPtr jarg1);

  /// <summary>
  /// Bool result marshaled as a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEventArgs_IsUndoing")]
  public static extern bool AcMapFeatureEventArgs_IsUndoing(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEventArgs_GetClassId")]
  public static extern int AcMapFeatureEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// One more handle than new_AcMapFeatureEventArgs before the bool, giving three IntPtr arguments
  /// followed by a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapFeatureToBeEventArgs")]
  public static extern IntPtr new_AcMapFeatureToBeEventArgs(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, bool jarg4);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapFeatureToBeEventArgs")]
  public static extern void delete_AcMapFeatureToBeEventArgs(IntPtr jarg1);

  /// <summary>
  /// Reads the handled flag as a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgs_GetHandled")]
  public static extern bool AcMapFeatureToBeEventArgs_GetHandled(IntPtr jarg1);

  /// <summary>
  /// Takes no value, only the handle, so the state it sets is decided entirely by native code; no
  /// entry in this class passes false back for this flag.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgs_SetHandled")]
  public static extern void AcMapFeatureToBeEventArgs_SetHandled(IntPtr jarg1);

  /// <summary>
  /// Reads the cancelled flag.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgs_GetCancelled")]
  public static extern bool AcMapFeatureToBeEventArgs_GetCancelled(IntPtr jarg1);

  /// <summary>
  /// Like SetHandled, this setter carries no value across the boundary.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgs_SetCancelled")]
  public static extern void AcMapFeatureToBeEventArgs_SetCancelled(IntPtr jarg1);

  /// <summary>
  /// Reads the record-for-undo flag.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgs_GetRecordForUndo")]
  public static extern bool AcMapFeatureToBeEventArgs_GetRecordForUndo(IntPtr jarg1);

  /// <summary>
  /// Valueless setter, in the same one-argument shape as the other setters of this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgs_SetRecordForUndo")]
  public static extern void AcMapFeatureToBeEventArgs_SetRecordForUndo(IntPtr jarg1);

  /// <summary>
  /// Returns a separate handle for the original feature, distinct from the GetFeature entry on
  /// AcMapFeatureEventArgs.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgs_GetOriginalFeature")]
  public static extern IntPtr AcMapFeatureToBeEventArgs_GetOriginalFeature(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgs_GetClassId")]
  public static extern int AcMapFeatureToBeEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Handle plus a UTF-16 name string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapLongTransactionEventArgs")]
  public static extern IntPtr new_AcMapLongTransactionEventArgs(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapLongTransactionEventArgs")]
  public static extern void delete_AcMapLongTransactionEventArgs(IntPtr jarg1);

  /// <summary>
  /// Returns a resource identifier handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLongTransactionEventArgs_GetResourceIdentifier")]
  public static extern IntPtr AcMapLongTransactionEventArgs_GetResourceIdentifier(IntPtr jarg1);

  /// <summary>
  /// The name is returned as a raw IntPtr rather than a String.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLongTransactionEventArgs_GetLtName")]
  public static extern IntPtr AcMapLongTransactionEventArgs_GetLtName(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLongTransactionEventArgs_GetClassId")]
  public static extern int AcMapLongTransactionEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same (handle, string) constructor shape as AcMapLongTransactionEventArgs.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapLongTransactionToBeEventArgs")]
  public static extern IntPtr new_AcMapLongTransactionToBeEventArgs(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapLongTransactionToBeEventArgs")]
  public static extern void delete_AcMapLongTransactionToBeEventArgs(IntPtr jarg1);

  /// <summary>
  /// Reads the handled flag as a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLongTransactionToBeEventArgs_GetHandled")]
  public static extern bool AcMapLongTransactionToBeEventArgs_GetHandled(IntPtr jarg1);

  /// <summary>
  /// Valueless setter; the flag value is chosen natively.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLongTransactionToBeEventArgs_SetHandled")]
  public static extern void AcMapLongTransactionToBeEventArgs_SetHandled(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLongTransactionToBeEventArgs_GetClassId")]
  public static extern int AcMapLongTransactionToBeEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Constructor taking two UTF-16 strings; null arguments reach native code as null pointers.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapPrintLayoutElementEventArgs")]
  public static extern IntPtr new_AcMapPrintLayoutElementEventArgs([MarshalAs(UnmanagedType.LPWStr)]String jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns the element name as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutElementEventArgs_GetName")]
  public static extern IntPtr AcMapPrintLayoutElementEventArgs_GetName(IntPtr jarg1);

  /// <summary>
  /// Returns the parent name as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutElementEventArgs_GetParentName")]
  public static extern IntPtr AcMapPrintLayoutElementEventArgs_GetParentName(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapPrintLayoutElementEventArgs")]
  public static extern void delete_AcMapPrintLayoutElementEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutElementEventArgs_GetClassId")]
  public static extern int AcMapPrintLayoutElementEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Two strings followed by a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapMapChangeEventArgs")]
  public static extern IntPtr new_AcMapMapChangeEventArgs([MarshalAs(UnmanagedType.LPWStr)]String jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, IntPtr jarg3);

  /// <summary>
  /// Returns the new name as an IntPtr; this type declares no separate getter for the other string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapChangeEventArgs_GetNewName")]
  public static extern IntPtr AcMapMapChangeEventArgs_GetNewName(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapMapChangeEventArgs")]
  public static extern void delete_AcMapMapChangeEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapChangeEventArgs_GetClassId")]
  public static extern int AcMapMapChangeEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Single-string constructor carrying a layer name.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_LayerCacheLoadingStartedEventArgs")]
  public static extern IntPtr new_LayerCacheLoadingStartedEventArgs([MarshalAs(UnmanagedType.LPWStr)]String jarg1);

  /// <summary>
  /// Returns the layer name as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_LayerCacheLoadingStartedEventArgs_GetLayerName")]
  public static extern IntPtr LayerCacheLoadingStartedEventArgs_GetLayerName(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_LayerCacheLoadingStartedEventArgs")]
  public static extern void delete_LayerCacheLoadingStartedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_LayerCacheLoadingStartedEventArgs_GetClassId")]
  public static extern int LayerCacheLoadingStartedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same single-string shape as the started event.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_LayerCacheLoadingEndedEventArgs")]
  public static extern IntPtr new_LayerCacheLoadingEndedEventArgs([MarshalAs(UnmanagedType.LPWStr)]String jarg1);

  /// <summary>
  /// Returns the layer name as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_LayerCacheLoadingEndedEventArgs_GetLayerName")]
  public static extern IntPtr LayerCacheLoadingEndedEventArgs_GetLayerName(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_LayerCacheLoadingEndedEventArgs")]
  public static extern void delete_LayerCacheLoadingEndedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_LayerCacheLoadingEndedEventArgs_GetClassId")]
  public static extern int LayerCacheLoadingEndedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Parameterless constructor; the object carries no data that this class declares a getter for.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AllLayerLoadingFinishedEventArgs")]
  public static extern IntPtr new_AllLayerLoadingFinishedEventArgs();

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AllLayerLoadingFinishedEventArgs")]
  public static extern void delete_AllLayerLoadingFinishedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AllLayerLoadingFinishedEventArgs_GetClassId")]
  public static extern int AllLayerLoadingFinishedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Constructor taking two handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapEditingEventArgs")]
  public static extern IntPtr new_AcMapEditingEventArgs(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapEditingEventArgs")]
  public static extern void delete_AcMapEditingEventArgs(IntPtr jarg1);

  /// <summary>
  /// Returns a resource identifier handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingEventArgs_GetResourceIdentifier")]
  public static extern IntPtr AcMapEditingEventArgs_GetResourceIdentifier(IntPtr jarg1);

  /// <summary>
  /// Returns a feature handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingEventArgs_GetFeature")]
  public static extern IntPtr AcMapEditingEventArgs_GetFeature(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingEventArgs_GetClassId")]
  public static extern int AcMapEditingEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same two-handle shape as new_AcMapEditingEventArgs; no getters of its own are declared here
  /// apart from GetClassId.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapGripEditEventArgs")]
  public static extern IntPtr new_AcMapGripEditEventArgs(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapGripEditEventArgs")]
  public static extern void delete_AcMapGripEditEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapGripEditEventArgs_GetClassId")]
  public static extern int AcMapGripEditEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Constructor taking an int and a handle; the int is sent as a plain 32-bit value.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapActionHandledEventArgs")]
  public static extern IntPtr new_AcMapActionHandledEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapActionHandledEventArgs")]
  public static extern void delete_AcMapActionHandledEventArgs(IntPtr jarg1);

  /// <summary>
  /// Reads the handled flag as a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapActionHandledEventArgs_GetHandled")]
  public static extern bool AcMapActionHandledEventArgs_GetHandled(IntPtr jarg1);

  /// <summary>
  /// Valueless setter taking only the handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapActionHandledEventArgs_SetHandled")]
  public static extern void AcMapActionHandledEventArgs_SetHandled(IntPtr jarg1);

  /// <summary>
  /// Returns a 32-bit action type with no named values declared here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapActionHandledEventArgs_GetActionType")]
  public static extern int AcMapActionHandledEventArgs_GetActionType(IntPtr jarg1);

  /// <summary>
  /// Returns a layer handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapActionHandledEventArgs_GetLayer")]
  public static extern IntPtr AcMapActionHandledEventArgs_GetLayer(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapActionHandledEventArgs_GetClassId")]
  public static extern int AcMapActionHandledEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same (int, handle) constructor shape as AcMapActionHandledEventArgs.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapCommandInvokedEventArgs")]
  public static extern IntPtr new_AcMapCommandInvokedEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapCommandInvokedEventArgs")]
  public static extern void delete_AcMapCommandInvokedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapCommandInvokedEventArgs_GetClassId")]
  public static extern int AcMapCommandInvokedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same (int, handle) shape again, under a third export.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapContextMenuItemEventArgs")]
  public static extern IntPtr new_AcMapContextMenuItemEventArgs(int jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapContextMenuItemEventArgs")]
  public static extern void delete_AcMapContextMenuItemEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapContextMenuItemEventArgs_GetClassId")]
  public static extern int AcMapContextMenuItemEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Constructor taking one handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_SchemaEditorOpeningEventArgs")]
  public static extern IntPtr new_SchemaEditorOpeningEventArgs(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_SchemaEditorOpeningEventArgs")]
  public static extern void delete_SchemaEditorOpeningEventArgs(IntPtr jarg1);

  /// <summary>
  /// Returns the feature source id as a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_SchemaEditorOpeningEventArgs_GetFeatureSourceId")]
  public static extern IntPtr SchemaEditorOpeningEventArgs_GetFeatureSourceId(IntPtr jarg1);

  /// <summary>
  /// Unlike the valueless setters elsewhere, this one also sends a UTF-16 string with the call.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_SchemaEditorOpeningEventArgs_SetCanceled")]
  public static extern void SchemaEditorOpeningEventArgs_SetCanceled(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_SchemaEditorOpeningEventArgs_Canceled")]
  public static extern bool SchemaEditorOpeningEventArgs_Canceled(IntPtr jarg1);

  /// <summary>
  /// Returns the message as a raw IntPtr, while SetCanceled sends its text as a marshaled String,
  /// so the two directions use different types.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_SchemaEditorOpeningEventArgs_Message")]
  public static extern IntPtr SchemaEditorOpeningEventArgs_Message(IntPtr jarg1);

  /// <summary>
  /// Valueless setter taking only the handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_SchemaEditorOpeningEventArgs_SetHandled")]
  public static extern void SchemaEditorOpeningEventArgs_SetHandled(IntPtr jarg1);

  /// <summary>
  /// Reads the handled flag.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_SchemaEditorOpeningEventArgs_Handled")]
  public static extern bool SchemaEditorOpeningEventArgs_Handled(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_SchemaEditorOpeningEventArgs_GetClassId")]
  public static extern int SchemaEditorOpeningEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Constructor taking a UTF-16 string and a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapBulkCommandEventArgs")]
  public static extern IntPtr new_AcMapBulkCommandEventArgs([MarshalAs(UnmanagedType.LPWStr)]String jarg1, bool jarg2);

  /// <summary>
  /// Returns the command name as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkCommandEventArgs_GetGlobalCmdName")]
  public static extern IntPtr AcMapBulkCommandEventArgs_GetGlobalCmdName(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkCommandEventArgs_GetCommandWasCancelled")]
  public static extern bool AcMapBulkCommandEventArgs_GetCommandWasCancelled(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapBulkCommandEventArgs")]
  public static extern void delete_AcMapBulkCommandEventArgs(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkCommandEventArgs_GetClassId")]
  public static extern int AcMapBulkCommandEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Constructor taking one handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapBulkFeaturesToBeErasedEventArgs")]
  public static extern IntPtr new_AcMapBulkFeaturesToBeErasedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapBulkFeaturesToBeErasedEventArgs")]
  public static extern void delete_AcMapBulkFeaturesToBeErasedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Returns a handle for the set of features.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkFeaturesToBeErasedEventArgs_GetFeaturesToBeErased")]
  public static extern IntPtr AcMapBulkFeaturesToBeErasedEventArgs_GetFeaturesToBeErased(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkFeaturesToBeErasedEventArgs_GetDisplayConfirmationDialog")]
  public static extern bool AcMapBulkFeaturesToBeErasedEventArgs_GetDisplayConfirmationDialog(IntPtr jarg1);

  /// <summary>
  /// Setter that does carry its value: true goes across as 1 and false as 0.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkFeaturesToBeErasedEventArgs_SetDisplayConfirmationDialog")]
  public static extern void AcMapBulkFeaturesToBeErasedEventArgs_SetDisplayConfirmationDialog(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkFeaturesToBeErasedEventArgs_GetPreventEraseOfFeatures")]
  public static extern bool AcMapBulkFeaturesToBeErasedEventArgs_GetPreventEraseOfFeatures(IntPtr jarg1);

  /// <summary>
  /// Setter with an explicit bool, like SetDisplayConfirmationDialog.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkFeaturesToBeErasedEventArgs_SetPreventEraseOfFeatures")]
  public static extern void AcMapBulkFeaturesToBeErasedEventArgs_SetPreventEraseOfFeatures(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkFeaturesToBeErasedEventArgs_GetClassId")]
  public static extern int AcMapBulkFeaturesToBeErasedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Parameterless constructor; its state is reached only through the getters and setters below.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapEditingCloningSupportedEventArgs")]
  public static extern IntPtr new_AcMapEditingCloningSupportedEventArgs();

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapEditingCloningSupportedEventArgs")]
  public static extern void delete_AcMapEditingCloningSupportedEventArgs(IntPtr jarg1);

  /// <summary>
  /// Reads the handled flag.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingCloningSupportedEventArgs_GetHandled")]
  public static extern bool AcMapEditingCloningSupportedEventArgs_GetHandled(IntPtr jarg1);

  /// <summary>
  /// Unlike the other SetHandled entries in this class, this one takes a bool, so a caller can send
  /// false as well as true.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingCloningSupportedEventArgs_SetHandled")]
  public static extern void AcMapEditingCloningSupportedEventArgs_SetHandled(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingCloningSupportedEventArgs_GetEditingCloningSupported")]
  public static extern bool AcMapEditingCloningSupportedEventArgs_GetEditingCloningSupported(IntPtr jarg1);

  /// <summary>
  /// Setter with an explicit bool value.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingCloningSupportedEventArgs_SetEditingCloningSupported")]
  public static extern void AcMapEditingCloningSupportedEventArgs_SetEditingCloningSupported(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingCloningSupportedEventArgs_GetClassId")]
  public static extern int AcMapEditingCloningSupportedEventArgs_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Builds a feature from three handles; all three are raw pointers and are not checked here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapFeature")]
  public static extern IntPtr new_AcMapFeature(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3);

  /// <summary>
  /// Returns a class definition handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeature_GetClassDefinition")]
  public static extern IntPtr AcMapFeature_GetClassDefinition(IntPtr jarg1);

  /// <summary>
  /// Returns a properties handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeature_GetProperties")]
  public static extern IntPtr AcMapFeature_GetProperties(IntPtr jarg1);

  /// <summary>
  /// Returns an identity handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeature_GetIdentity")]
  public static extern IntPtr AcMapFeature_GetIdentity(IntPtr jarg1);

  /// <summary>
  /// Releases the native feature.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapFeature")]
  public static extern void delete_AcMapFeature(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeature_GetClassId")]
  public static extern int AcMapFeature_GetClassId(IntPtr jarg1);

  /// <summary>
  /// The first argument is a 64-bit long rather than an IntPtr, so it keeps its full width in a
  /// 32-bit process.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_AddFeaturesToSelectionSetInternal")]
  public static extern void AcMapFeatureEntityService_AddFeaturesToSelectionSetInternal(long jarg1, IntPtr jarg2);

  /// <summary>
  /// Takes a long and returns a 32-bit int; no named values are declared here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_GetEntityTypeInternal")]
  public static extern int AcMapFeatureEntityService_GetEntityTypeInternal(long jarg1);

  /// <summary>
  /// Long in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_GetLayerInternal")]
  public static extern IntPtr AcMapFeatureEntityService_GetLayerInternal(long jarg1);

  /// <summary>
  /// Handle in, handle out; unlike its neighbours it has no long argument.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_GetFeaturesForFeatureEntitiesInternal")]
  public static extern IntPtr AcMapFeatureEntityService_GetFeaturesForFeatureEntitiesInternal(IntPtr jarg1);

  /// <summary>
  /// Long plus handle in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_GetFeaturesForSubObjectsInternal")]
  public static extern IntPtr AcMapFeatureEntityService_GetFeaturesForSubObjectsInternal(long jarg1, IntPtr jarg2);

  /// <summary>
  /// Takes a single handle and returns void.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_HighlightFeaturesInternal")]
  public static extern void AcMapFeatureEntityService_HighlightFeaturesInternal(IntPtr jarg1);

  /// <summary>
  /// Same shape as HighlightFeaturesInternal, bound to its own export.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_UnhighlightFeaturesInternal")]
  public static extern void AcMapFeatureEntityService_UnhighlightFeaturesInternal(IntPtr jarg1);

  /// <summary>
  /// Returns void, so any result must reach the caller through native state behind the handle or
  /// the long, not through the return value.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_GetSelectionInternal")]
  public static extern void AcMapFeatureEntityService_GetSelectionInternal(IntPtr jarg1, long jarg2);

  /// <summary>
  /// Same as GetSelectionInternal plus a third handle argument.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_GetFilteredSelectionInternal")]
  public static extern void AcMapFeatureEntityService_GetFilteredSelectionInternal(IntPtr jarg1, long jarg2, IntPtr jarg3);

  /// <summary>
  /// Takes a long and returns nothing; the value is passed by value, so the managed copy is
  /// unchanged afterwards.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_FreeAdsNameInternal")]
  public static extern void AcMapFeatureEntityService_FreeAdsNameInternal(long jarg1);

  /// <summary>
  /// Handle in, 64-bit long out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityService_GetBulkEntityIdInternal")]
  public static extern long AcMapFeatureEntityService_GetBulkEntityIdInternal(IntPtr jarg1);

  /// <summary>
  /// Releases the native service.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapFeatureEntityService")]
  public static extern void delete_AcMapFeatureEntityService(IntPtr jarg1);

  /// <summary>
  /// Returns a handle for the provider list.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetFeatureProviders")]
  public static extern IntPtr AcMapFeatureService_GetFeatureProviders(IntPtr jarg1);

  /// <summary>
  /// A handle plus three UTF-16 strings, returning a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetConnectionPropertyValues")]
  public static extern IntPtr AcMapFeatureService_GetConnectionPropertyValues(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4);

  /// <summary>
  /// String form of TestConnection; the bool result is a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_TestConnection__SWIG_0")]
  public static extern bool AcMapFeatureService_TestConnection__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Handle form of TestConnection, the _1 partner.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_TestConnection__SWIG_1")]
  public static extern bool AcMapFeatureService_TestConnection__SWIG_1(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// GetCapabilities with one string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetCapabilities__SWIG_0")]
  public static extern IntPtr AcMapFeatureService_GetCapabilities__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// GetCapabilities with two strings.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetCapabilities__SWIG_1")]
  public static extern IntPtr AcMapFeatureService_GetCapabilities__SWIG_1(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// DescribeSchema with a handle and a string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_DescribeSchema__SWIG_0")]
  public static extern IntPtr AcMapFeatureService_DescribeSchema__SWIG_0(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// DescribeSchema with an extra trailing handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_DescribeSchema__SWIG_1")]
  public static extern IntPtr AcMapFeatureService_DescribeSchema__SWIG_1(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4);

  /// <summary>
  /// XML variant with the same arguments as DescribeSchema _0, returning a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_DescribeSchemaAsXml__SWIG_0")]
  public static extern IntPtr AcMapFeatureService_DescribeSchemaAsXml__SWIG_0(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// XML variant matching DescribeSchema _1.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_DescribeSchemaAsXml__SWIG_1")]
  public static extern IntPtr AcMapFeatureService_DescribeSchemaAsXml__SWIG_1(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4);

  /// <summary>
  /// Handle in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_SchemaToXml")]
  public static extern IntPtr AcMapFeatureService_SchemaToXml(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// XML text is marshaled as UTF-16 whatever encoding the text itself declares, because the
  /// marshaler does not read the content.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_XmlToSchema")]
  public static extern IntPtr AcMapFeatureService_XmlToSchema(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Takes two handles besides the service handle and returns void.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_ApplySchema")]
  public static extern void AcMapFeatureService_ApplySchema(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3);

  /// <summary>
  /// SelectFeatures _0: handle, string, handle. A fuller _1 form appears later, with one more
  /// string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_SelectFeatures__SWIG_0")]
  public static extern IntPtr AcMapFeatureService_SelectFeatures__SWIG_0(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4);

  /// <summary>
  /// Same argument shape as SelectFeatures _0, bound to a different export.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_SelectAggregate")]
  public static extern IntPtr AcMapFeatureService_SelectAggregate(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4);

  /// <summary>
  /// UpdateFeatures _0 ends with a bool, while _1 ends with a handle; _2 and _3 appear further
  /// down.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_UpdateFeatures__SWIG_0")]
  public static extern IntPtr AcMapFeatureService_UpdateFeatures__SWIG_0(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, bool jarg4);

  /// <summary>
  /// UpdateFeatures _1, with a handle in place of the bool.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_UpdateFeatures__SWIG_1")]
  public static extern IntPtr AcMapFeatureService_UpdateFeatures__SWIG_1(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, IntPtr jarg4);

  /// <summary>
  /// Handle in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_BeginTransaction")]
  public static extern IntPtr AcMapFeatureService_BeginTransaction(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Two-argument SQL query form.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_ExecuteSqlQuery__SWIG_0")]
  public static extern IntPtr AcMapFeatureService_ExecuteSqlQuery__SWIG_0(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Extends _0 with two more handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_ExecuteSqlQuery__SWIG_1")]
  public static extern IntPtr AcMapFeatureService_ExecuteSqlQuery__SWIG_1(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4, IntPtr jarg5);

  /// <summary>
  /// The int result is a plain 32-bit value.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_ExecuteSqlNonQuery__SWIG_0")]
  public static extern int AcMapFeatureService_ExecuteSqlNonQuery__SWIG_0(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Extends NonQuery _0 with two more handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_ExecuteSqlNonQuery__SWIG_1")]
  public static extern int AcMapFeatureService_ExecuteSqlNonQuery__SWIG_1(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4, IntPtr jarg5);

  /// <summary>
  /// Handle, handle, and a 4-byte BOOL, returning a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetSpatialContexts")]
  public static extern IntPtr AcMapFeatureService_GetSpatialContexts(IntPtr jarg1, IntPtr jarg2, bool jarg3);

  /// <summary>
  /// Same shape as GetSpatialContexts.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetLongTransactions")]
  public static extern IntPtr AcMapFeatureService_GetLongTransactions(IntPtr jarg1, IntPtr jarg2, bool jarg3);

  /// <summary>
  /// Bool result for a handle and string pair.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_SetLongTransaction")]
  public static extern bool AcMapFeatureService_SetLongTransaction(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Handle in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetSchemas")]
  public static extern IntPtr AcMapFeatureService_GetSchemas(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Handle plus a UTF-16 string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetClasses")]
  public static extern IntPtr AcMapFeatureService_GetClasses(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Handle plus two strings.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetClassDefinition")]
  public static extern IntPtr AcMapFeatureService_GetClassDefinition(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4);

  /// <summary>
  /// Void result with two handle arguments.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_CreateFeatureSource")]
  public static extern void AcMapFeatureService_CreateFeatureSource(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3);

  /// <summary>
  /// DescribeWfsFeatureType _0 with two handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_DescribeWfsFeatureType__SWIG_0")]
  public static extern IntPtr AcMapFeatureService_DescribeWfsFeatureType__SWIG_0(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3);

  /// <summary>
  /// Adds two strings to the _0 form.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_DescribeWfsFeatureType__SWIG_1")]
  public static extern IntPtr AcMapFeatureService_DescribeWfsFeatureType__SWIG_1(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4, [MarshalAs(UnmanagedType.LPWStr)]String jarg5);

  /// <summary>
  /// The three GetWfsFeature overloads share their first seven parameters, ending in a 32-bit int.
  /// _1 adds two strings and _2 adds five. Arguments are positional, so a string placed in the
  /// wrong slot still marshals without any error.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetWfsFeature__SWIG_0")]
  public static extern IntPtr AcMapFeatureService_GetWfsFeature__SWIG_0(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4, [MarshalAs(UnmanagedType.LPWStr)]String jarg5, [MarshalAs(UnmanagedType.LPWStr)]String jarg6, int jarg7);

  /// <summary>
  /// The nine-argument overload.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetWfsFeature__SWIG_1")]
  public static extern IntPtr AcMapFeatureService_GetWfsFeature__SWIG_1(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4, [MarshalAs(UnmanagedType.LPWStr)]String jarg5, [MarshalAs(UnmanagedType.LPWStr)]String jarg6, int jarg7, [MarshalAs(UnmanagedType.LPWStr)]String jarg8, [MarshalAs(UnmanagedType.LPWStr)]String jarg9);

  /// <summary>
  /// The twelve-argument overload; every trailing string is marshaled separately as UTF-16.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetWfsFeature__SWIG_2")]
  public static extern IntPtr AcMapFeatureService_GetWfsFeature__SWIG_2(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4, [MarshalAs(UnmanagedType.LPWStr)]String jarg5, [MarshalAs(UnmanagedType.LPWStr)]String jarg6, int jarg7, [MarshalAs(UnmanagedType.LPWStr)]String jarg8, [MarshalAs(UnmanagedType.LPWStr)]String jarg9, [MarshalAs(UnmanagedType.LPWStr)]String jarg10, [MarshalAs(UnmanagedType.LPWStr)]String jarg11, [MarshalAs(UnmanagedType.LPWStr)]String jarg12);

  /// <summary>
  /// Two strings in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_EnumerateDataStores")]
  public static extern IntPtr AcMapFeatureService_EnumerateDataStores(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Same shape as EnumerateDataStores, bound to its own export.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetSchemaMapping")]
  public static extern IntPtr AcMapFeatureService_GetSchemaMapping(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// SelectFeatures _1, which adds a trailing string to the _0 shape.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_SelectFeatures__SWIG_1")]
  public static extern IntPtr AcMapFeatureService_SelectFeatures__SWIG_1(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4, [MarshalAs(UnmanagedType.LPWStr)]String jarg5);

  /// <summary>
  /// Same argument shape as SelectFeatures _0.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetLockedFeatures")]
  public static extern IntPtr AcMapFeatureService_GetLockedFeatures(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4);

  /// <summary>
  /// Void result taking two handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_BindConnection")]
  public static extern void AcMapFeatureService_BindConnection(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Same shape as BindConnection, bound to its own export.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_UnbindConnection")]
  public static extern void AcMapFeatureService_UnbindConnection(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native service.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapFeatureService")]
  public static extern void delete_AcMapFeatureService(IntPtr jarg1);

  /// <summary>
  /// Two handles in, 64-bit long out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_GetFdoConnectionInternal")]
  public static extern long AcMapFeatureService_GetFdoConnectionInternal(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Two handles in, 4-byte BOOL out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_IsConnectedInternal")]
  public static extern bool AcMapFeatureService_IsConnectedInternal(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Extends UpdateFeatures _0 with two more bools, each sent as 0 or 1.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_UpdateFeatures__SWIG_2")]
  public static extern IntPtr AcMapFeatureService_UpdateFeatures__SWIG_2(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, bool jarg4, bool jarg5, bool jarg6);

  /// <summary>
  /// Extends UpdateFeatures _1 with two more bools.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureService_UpdateFeatures__SWIG_3")]
  public static extern IntPtr AcMapFeatureService_UpdateFeatures__SWIG_3(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, IntPtr jarg4, bool jarg5, bool jarg6);

  /// <summary>
  /// Takes only the transaction handle and returns void.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureTransaction_Commit")]
  public static extern void AcMapFeatureTransaction_Commit(IntPtr jarg1);

  /// <summary>
  /// Same shape as Commit.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureTransaction_Rollback")]
  public static extern void AcMapFeatureTransaction_Rollback(IntPtr jarg1);

  /// <summary>
  /// Returns the feature source handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureTransaction_GetFeatureSource")]
  public static extern IntPtr AcMapFeatureTransaction_GetFeatureSource(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureTransaction_IsNestedTransaction")]
  public static extern bool AcMapFeatureTransaction_IsNestedTransaction(IntPtr jarg1);

  /// <summary>
  /// Releases the native transaction.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapFeatureTransaction")]
  public static extern void delete_AcMapFeatureTransaction(IntPtr jarg1);

  /// <summary>
  /// Starts with a 64-bit long, followed by two handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapViewport_CreateResourceDefinitionXmlInternal__SWIG_0")]
  public static extern IntPtr AcMapMapViewport_CreateResourceDefinitionXmlInternal__SWIG_0(long jarg1, IntPtr jarg2, IntPtr jarg3);

  /// <summary>
  /// Adds a trailing 32-bit int to _0.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapViewport_CreateResourceDefinitionXmlInternal__SWIG_1")]
  public static extern IntPtr AcMapMapViewport_CreateResourceDefinitionXmlInternal__SWIG_1(long jarg1, IntPtr jarg2, IntPtr jarg3, int jarg4);

  /// <summary>
  /// Handle in, long out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapViewport_GetViewportEntityIdInternal")]
  public static extern long AcMapMapViewport_GetViewportEntityIdInternal(IntPtr jarg1);

  /// <summary>
  /// Releases the native viewport.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapMapViewport")]
  public static extern void delete_AcMapMapViewport(IntPtr jarg1);

  /// <summary>
  /// Parameterless, so the handle comes from native state alone; repeated calls cross the boundary
  /// each time.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutService_GetInstance")]
  public static extern IntPtr AcMapPrintLayoutService_GetInstance();

  /// <summary>
  /// Releases the service handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapPrintLayoutService")]
  public static extern void delete_AcMapPrintLayoutService(IntPtr jarg1);

  /// <summary>
  /// A handle, a long, then three more handles, returning a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutService_CreateMapViewportFromQuadatorViewportInternal")]
  public static extern IntPtr AcMapPrintLayoutService_CreateMapViewportFromQuadatorViewportInternal(IntPtr jarg1, long jarg2, IntPtr jarg3, IntPtr jarg4, IntPtr jarg5);

  /// <summary>
  /// Handle plus long in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutService_GetResourceIdsFromQuadatorViewportInternal")]
  public static extern IntPtr AcMapPrintLayoutService_GetResourceIdsFromQuadatorViewportInternal(IntPtr jarg1, long jarg2);

  /// <summary>
  /// Parameterless constructor; all settings go through the get/set pairs that follow.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapFeatureAcquisitionOptions")]
  public static extern IntPtr new_AcMapFeatureAcquisitionOptions();

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_GetHasZ")]
  public static extern bool AcMapFeatureAcquisitionOptions_GetHasZ(IntPtr jarg1);

  /// <summary>
  /// Bool setter; true is sent as 1.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_SetHasZ")]
  public static extern void AcMapFeatureAcquisitionOptions_SetHasZ(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_GetHasM")]
  public static extern bool AcMapFeatureAcquisitionOptions_GetHasM(IntPtr jarg1);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_SetHasM")]
  public static extern void AcMapFeatureAcquisitionOptions_SetHasM(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_GetAllowArcs")]
  public static extern bool AcMapFeatureAcquisitionOptions_GetAllowArcs(IntPtr jarg1);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_SetAllowArcs")]
  public static extern void AcMapFeatureAcquisitionOptions_SetAllowArcs(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_GetAllowTessellatedArcs")]
  public static extern bool AcMapFeatureAcquisitionOptions_GetAllowTessellatedArcs(IntPtr jarg1);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_SetAllowTessellatedArcs")]
  public static extern void AcMapFeatureAcquisitionOptions_SetAllowTessellatedArcs(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Returns the property name as an IntPtr, while the setter below takes a String.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_GetGeometryPropertyName")]
  public static extern IntPtr AcMapFeatureAcquisitionOptions_GetGeometryPropertyName(IntPtr jarg1);

  /// <summary>
  /// The name is sent as UTF-16, and a null String becomes a null pointer.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_SetGeometryPropertyName")]
  public static extern void AcMapFeatureAcquisitionOptions_SetGeometryPropertyName(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_GetAcquireStylized")]
  public static extern bool AcMapFeatureAcquisitionOptions_GetAcquireStylized(IntPtr jarg1);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_SetAcquireStylized")]
  public static extern void AcMapFeatureAcquisitionOptions_SetAcquireStylized(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_GetAllowPolygonInnerRings")]
  public static extern bool AcMapFeatureAcquisitionOptions_GetAllowPolygonInnerRings(IntPtr jarg1);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_SetAllowPolygonInnerRings")]
  public static extern void AcMapFeatureAcquisitionOptions_SetAllowPolygonInnerRings(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Releases the native options object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapFeatureAcquisitionOptions")]
  public static extern void delete_AcMapFeatureAcquisitionOptions(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptions_GetClassId")]
  public static extern int AcMapFeatureAcquisitionOptions_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Three handles, a UTF-16 string and a handle, returning a 32-bit int; the three Acquire entries
  /// share this exact shape.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingService_AcquirePoint")]
  public static extern int AcMapEditingService_AcquirePoint(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4, IntPtr jarg5);

  /// <summary>
  /// Same shape as AcquirePoint.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingService_AcquireLineString")]
  public static extern int AcMapEditingService_AcquireLineString(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4, IntPtr jarg5);

  /// <summary>
  /// Same shape as AcquirePoint.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingService_AcquirePolygon")]
  public static extern int AcMapEditingService_AcquirePolygon(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4, IntPtr jarg5);

  /// <summary>
  /// Releases the service handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapEditingService")]
  public static extern void delete_AcMapEditingService(IntPtr jarg1);

  /// <summary>
  /// Parameterless handle lookup.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingService_GetInstanceInternal")]
  public static extern IntPtr AcMapEditingService_GetInstanceInternal();

  /// <summary>
  /// Five handles and a trailing int, returning nothing.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingService_FireDigitizeNotificationInternal")]
  public static extern void AcMapEditingService_FireDigitizeNotificationInternal(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, IntPtr jarg4, IntPtr jarg5, int jarg6);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapIdentityCollection_GetClassId")]
  public static extern int AcMapIdentityCollection_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Releases the native collection.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapIdentityCollection")]
  public static extern void delete_AcMapIdentityCollection(IntPtr jarg1);

  /// <summary>
  /// Returns a new handle, unlike AcMapMap_Create, which returns void.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_Create")]
  public static extern IntPtr AcMapLayer_Create(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetVisible")]
  public static extern void AcMapLayer_SetVisible(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_IsVisible")]
  public static extern bool AcMapLayer_IsVisible(IntPtr jarg1);

  /// <summary>
  /// The name is sent as UTF-16.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetName")]
  public static extern void AcMapLayer_SetName(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// ForceRefresh _0 takes only the layer handle; _1, declared further down, adds a second handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_ForceRefresh__SWIG_0")]
  public static extern void AcMapLayer_ForceRefresh__SWIG_0(IntPtr jarg1);

  /// <summary>
  /// Layer handle only, void result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_ZoomToLayer")]
  public static extern void AcMapLayer_ZoomToLayer(IntPtr jarg1);

  /// <summary>
  /// Returns an extents handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetExtents")]
  public static extern IntPtr AcMapLayer_GetExtents(IntPtr jarg1);

  /// <summary>
  /// Returns a spatial context handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetSpatialContext")]
  public static extern IntPtr AcMapLayer_GetSpatialContext(IntPtr jarg1);

  /// <summary>
  /// Returns a class definition handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetClassDefinition")]
  public static extern IntPtr AcMapLayer_GetClassDefinition(IntPtr jarg1);

  /// <summary>
  /// Handle in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SelectFeatures")]
  public static extern IntPtr AcMapLayer_SelectFeatures(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Same shape as SelectFeatures.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SelectAggregate")]
  public static extern IntPtr AcMapLayer_SelectAggregate(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Same shape as SelectFeatures.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_UpdateFeatures")]
  public static extern IntPtr AcMapLayer_UpdateFeatures(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// The edit mode travels as a plain int with no named values declared here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetEditMode")]
  public static extern void AcMapLayer_SetEditMode(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Reads the edit mode as an int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetEditMode")]
  public static extern int AcMapLayer_GetEditMode(IntPtr jarg1);

  /// <summary>
  /// Takes two handles and returns void.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SaveFeatureChanges")]
  public static extern void AcMapLayer_SaveFeatureChanges(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetLockedFeatures")]
  public static extern IntPtr AcMapLayer_GetLockedFeatures(IntPtr jarg1);

  /// <summary>
  /// Layer handle only.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_DiscardFeatureChanges")]
  public static extern void AcMapLayer_DiscardFeatureChanges(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetIdsOfEditSetFeatures")]
  public static extern IntPtr AcMapLayer_GetIdsOfEditSetFeatures(IntPtr jarg1);

  /// <summary>
  /// The name is sent as UTF-16.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetFeatureClassName")]
  public static extern void AcMapLayer_SetFeatureClassName(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_IsCached")]
  public static extern bool AcMapLayer_IsCached(IntPtr jarg1);

  /// <summary>
  /// Layer handle only, void result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_CreateCache")]
  public static extern void AcMapLayer_CreateCache(IntPtr jarg1);

  /// <summary>
  /// Handle in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetFeatures")]
  public static extern IntPtr AcMapLayer_GetFeatures(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Takes a handle for the target features and a bool sent as 0 or 1.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetFeatureVisibility")]
  public static extern void AcMapLayer_SetFeatureVisibility(IntPtr jarg1, IntPtr jarg2, bool jarg3);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetExpandInLegend")]
  public static extern bool AcMapLayer_GetExpandInLegend(IntPtr jarg1);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetExpandInLegend")]
  public static extern void AcMapLayer_SetExpandInLegend(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Takes two handles besides the layer.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetLayerDefinition")]
  public static extern void AcMapLayer_SetLayerDefinition(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3);

  /// <summary>
  /// The _1 overload of ForceRefresh with an extra handle; its suffix, not its place in the file,
  /// ties it to _0.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_ForceRefresh__SWIG_1")]
  public static extern void AcMapLayer_ForceRefresh__SWIG_1(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native layer.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapLayer")]
  public static extern void delete_AcMapLayer(IntPtr jarg1);

  /// <summary>
  /// Takes a handle for the orientation properties object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetOrientationPropertiesInternal")]
  public static extern void AcMapLayer_SetOrientationPropertiesInternal(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Returns an orientation properties handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetOrientationPropertiesInternal")]
  public static extern IntPtr AcMapLayer_GetOrientationPropertiesInternal(IntPtr jarg1);

  /// <summary>
  /// A long followed by a bool.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_CreateMTextForLabelsInternal")]
  public static extern void AcMapLayer_CreateMTextForLabelsInternal(IntPtr jarg1, long jarg2, bool jarg3);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_AreLabelsDefinedInternal")]
  public static extern bool AcMapLayer_AreLabelsDefinedInternal(IntPtr jarg1);

  /// <summary>
  /// Three UTF-16 strings and a bool; the strings are positional and are not checked here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_CreateAnnotativeTextForLabelsInternal")]
  public static extern void AcMapLayer_CreateAnnotativeTextForLabelsInternal(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4, bool jarg5);

  /// <summary>
  /// A long followed by an int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetMTextLabelInternal")]
  public static extern void AcMapLayer_SetMTextLabelInternal(IntPtr jarg1, long jarg2, int jarg3);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_IsTextLayerInternal")]
  public static extern bool AcMapLayer_IsTextLayerInternal(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_HasEditedLabelsInternal")]
  public static extern bool AcMapLayer_HasEditedLabelsInternal(IntPtr jarg1);

  /// <summary>
  /// Carries no value in, yet returns a bool, so success or the resulting state is reported through
  /// the return.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetLayerReadOnlyInternal")]
  public static extern bool AcMapLayer_SetLayerReadOnlyInternal(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_IsLayerReadOnlyInternal")]
  public static extern bool AcMapLayer_IsLayerReadOnlyInternal(IntPtr jarg1);

  /// <summary>
  /// The order is a 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_SetOrderInternal")]
  public static extern void AcMapLayer_SetOrderInternal(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Reads the order as an int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetOrderInternal")]
  public static extern int AcMapLayer_GetOrderInternal(IntPtr jarg1);

  /// <summary>
  /// Returns an IntPtr that the caller must read itself.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayer_GetLayerDefinitionXMLInternal")]
  public static extern IntPtr AcMapLayer_GetLayerDefinitionXMLInternal(IntPtr jarg1);

  /// <summary>
  /// Its four arguments (string, int, double, int) match the four getters below in type and order,
  /// the string coming back as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapLayerOrientationProperties")]
  public static extern IntPtr new_AcMapLayerOrientationProperties([MarshalAs(UnmanagedType.LPWStr)]String jarg1, int jarg2, double jarg3, int jarg4);

  /// <summary>
  /// Returns the name as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerOrientationProperties_GetOrientationPropertyName")]
  public static extern IntPtr AcMapLayerOrientationProperties_GetOrientationPropertyName(IntPtr jarg1);

  /// <summary>
  /// Int result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerOrientationProperties_GetOrientationUnits")]
  public static extern int AcMapLayerOrientationProperties_GetOrientationUnits(IntPtr jarg1);

  /// <summary>
  /// A double is blittable and is returned directly with no conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerOrientationProperties_GetOrientationBaseAngle")]
  public static extern double AcMapLayerOrientationProperties_GetOrientationBaseAngle(IntPtr jarg1);

  /// <summary>
  /// Int result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerOrientationProperties_GetOrientationDirection")]
  public static extern int AcMapLayerOrientationProperties_GetOrientationDirection(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapLayerOrientationProperties")]
  public static extern void delete_AcMapLayerOrientationProperties(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerOrientationProperties_GetClassId")]
  public static extern int AcMapLayerOrientationProperties_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Single-string constructor.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapLayerGroup")]
  public static extern IntPtr new_AcMapLayerGroup([MarshalAs(UnmanagedType.LPWStr)]String jarg1);

  /// <summary>
  /// The name is sent as UTF-16.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerGroup_SetName")]
  public static extern void AcMapLayerGroup_SetName(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns the name as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerGroup_GetName")]
  public static extern IntPtr AcMapLayerGroup_GetName(IntPtr jarg1);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerGroup_SetVisible")]
  public static extern void AcMapLayerGroup_SetVisible(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Releases the native group.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapLayerGroup")]
  public static extern void delete_AcMapLayerGroup(IntPtr jarg1);

  /// <summary>
  /// Returns an int order.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerGroup_GetOrderInternal")]
  public static extern int AcMapLayerGroup_GetOrderInternal(IntPtr jarg1);

  /// <summary>
  /// No arguments, so it acts on no particular map handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_ForceScreenRefresh")]
  public static extern void AcMapMap_ForceScreenRefresh();

  /// <summary>
  /// Map handle plus extent handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_ZoomToExtent")]
  public static extern void AcMapMap_ZoomToExtent(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Map handle plus point handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_SetViewCenter")]
  public static extern void AcMapMap_SetViewCenter(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// The scale is a double passed by value.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_SetViewScale")]
  public static extern void AcMapMap_SetViewScale(IntPtr jarg1, double jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetSessionId")]
  public static extern IntPtr AcMapMap_GetSessionId(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetObjectId")]
  public static extern IntPtr AcMapMap_GetObjectId(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetMapDefinition")]
  public static extern IntPtr AcMapMap_GetMapDefinition(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetMapSRS")]
  public static extern IntPtr AcMapMap_GetMapSRS(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetMapExtent")]
  public static extern IntPtr AcMapMap_GetMapExtent(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetLayers")]
  public static extern IntPtr AcMapMap_GetLayers(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetLayerGroups")]
  public static extern IntPtr AcMapMap_GetLayerGroups(IntPtr jarg1);

  /// <summary>
  /// Create _0: three handles and a string, with a void result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_Create__SWIG_0")]
  public static extern void AcMapMap_Create__SWIG_0(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4);

  /// <summary>
  /// Create _1 swaps the second handle for a string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_Create__SWIG_1")]
  public static extern void AcMapMap_Create__SWIG_1(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, IntPtr jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4);

  /// <summary>
  /// Handle, handle, string; void result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_Open")]
  public static extern void AcMapMap_Open(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetViewCenter")]
  public static extern IntPtr AcMapMap_GetViewCenter(IntPtr jarg1);

  /// <summary>
  /// Returns the scale as a double.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetViewScale")]
  public static extern double AcMapMap_GetViewScale(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetDataExtent")]
  public static extern IntPtr AcMapMap_GetDataExtent(IntPtr jarg1);

  /// <summary>
  /// Returns the dpi as an int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetDisplayDpi")]
  public static extern int AcMapMap_GetDisplayDpi(IntPtr jarg1);

  /// <summary>
  /// Int result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetDisplayWidth")]
  public static extern int AcMapMap_GetDisplayWidth(IntPtr jarg1);

  /// <summary>
  /// Int result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetDisplayHeight")]
  public static extern int AcMapMap_GetDisplayHeight(IntPtr jarg1);

  /// <summary>
  /// Int count, read fresh on every call.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetFiniteDisplayScaleCount")]
  public static extern int AcMapMap_GetFiniteDisplayScaleCount(IntPtr jarg1);

  /// <summary>
  /// Takes an int argument and returns a double.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetFiniteDisplayScaleAt")]
  public static extern double AcMapMap_GetFiniteDisplayScaleAt(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetBackgroundColor")]
  public static extern IntPtr AcMapMap_GetBackgroundColor(IntPtr jarg1);

  /// <summary>
  /// Void result, while ImportLayer below returns a handle for the same argument shape.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_LoadLayer")]
  public static extern void AcMapMap_LoadLayer(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Same arguments as LoadLayer, returning a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_ImportLayer")]
  public static extern IntPtr AcMapMap_ImportLayer(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Handle plus string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_SaveLayer")]
  public static extern void AcMapMap_SaveLayer(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Returns an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetName")]
  public static extern IntPtr AcMapMap_GetName(IntPtr jarg1);

  /// <summary>
  /// Bool setter.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_SetSynchronousLoading")]
  public static extern void AcMapMap_SetSynchronousLoading(IntPtr jarg1, bool jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL; IsSynchronousLoading below is a separate export with the same shape.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetSynchronousLoading")]
  public static extern bool AcMapMap_GetSynchronousLoading(IntPtr jarg1);

  /// <summary>
  /// Same signature as GetSynchronousLoading.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_IsSynchronousLoading")]
  public static extern bool AcMapMap_IsSynchronousLoading(IntPtr jarg1);

  /// <summary>
  /// The name is sent as UTF-16.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_SetName")]
  public static extern void AcMapMap_SetName(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Releases the native map.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapMap")]
  public static extern void delete_AcMapMap(IntPtr jarg1);

  /// <summary>
  /// Parameterless handle lookup.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetCurrentMapInternal")]
  public static extern IntPtr AcMapMap_GetCurrentMapInternal();

  /// <summary>
  /// Handle, long and int in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_AddLayersAsyncInternal")]
  public static extern IntPtr AcMapMap_AddLayersAsyncInternal(IntPtr jarg1, long jarg2, int jarg3);

  /// <summary>
  /// Two strings in, 64-bit long out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_CreateTextLayerInternal")]
  public static extern long AcMapMap_CreateTextLayerInternal(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Takes two ints and no map handle, so only those numbers and native state determine the result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetFeatureLabelFromPointInternal")]
  public static extern IntPtr AcMapMap_GetFeatureLabelFromPointInternal(int jarg1, int jarg2);

  /// <summary>
  /// Long in, double out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetMetersPerWorldUnitInternal")]
  public static extern double AcMapMap_GetMetersPerWorldUnitInternal(long jarg1);

  /// <summary>
  /// Handle plus string, void result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_CreateUniqueLayerElementInternal")]
  public static extern void AcMapMap_CreateUniqueLayerElementInternal(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Handle, handle and string in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_GetLayersForFeatureClassInternal")]
  public static extern IntPtr AcMapMap_GetLayersForFeatureClassInternal(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Nothing on the managed side records that this was called, so any pairing with
  /// EndLoadingLayersInternal is kept outside these declarations.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_BeginLoadingLayersInternal")]
  public static extern void AcMapMap_BeginLoadingLayersInternal(IntPtr jarg1);

  /// <summary>
  /// Same single-handle shape as BeginLoadingLayersInternal.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_EndLoadingLayersInternal")]
  public static extern void AcMapMap_EndLoadingLayersInternal(IntPtr jarg1);

  /// <summary>
  /// Map handle only.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMap_ActivateDrawOrderInternal")]
  public static extern void AcMapMap_ActivateDrawOrderInternal(IntPtr jarg1);

  /// <summary>
  /// Four handles, void result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_UpdateRepository")]
  public static extern void AcMapResourceService_UpdateRepository(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, IntPtr jarg4);

  /// <summary>
  /// Two handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_ApplyResourcePackage")]
  public static extern void AcMapResourceService_ApplyResourcePackage(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Four handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_SetResource")]
  public static extern void AcMapResourceService_SetResource(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, IntPtr jarg4);

  /// <summary>
  /// Two handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_DeleteResource")]
  public static extern void AcMapResourceService_DeleteResource(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Three handles and a bool sent as 0 or 1.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_MoveResource")]
  public static extern void AcMapResourceService_MoveResource(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, bool jarg4);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_ResourceExists")]
  public static extern bool AcMapResourceService_ResourceExists(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Same shape as MoveResource.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_CopyResource")]
  public static extern void AcMapResourceService_CopyResource(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3, bool jarg4);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_GetResourceHeader")]
  public static extern IntPtr AcMapResourceService_GetResourceHeader(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Two handles, a string and a bool.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_ChangeResourceOwner")]
  public static extern void AcMapResourceService_ChangeResourceOwner(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, bool jarg4);

  /// <summary>
  /// Two handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_InheritPermissionsFrom")]
  public static extern void AcMapResourceService_InheritPermissionsFrom(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Two handles, two strings and a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_SetResourceData")]
  public static extern void AcMapResourceService_SetResourceData(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4, IntPtr jarg5);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_GetResourceMetadata")]
  public static extern IntPtr AcMapResourceService_GetResourceMetadata(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Three handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_SetResourceMetadata")]
  public static extern void AcMapResourceService_SetResourceMetadata(IntPtr jarg1, IntPtr jarg2, IntPtr jarg3);

  /// <summary>
  /// Handle, handle and string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_DeleteResourceData")]
  public static extern void AcMapResourceService_DeleteResourceData(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Two handles, two strings and a bool.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_RenameResourceData")]
  public static extern void AcMapResourceService_RenameResourceData(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, [MarshalAs(UnmanagedType.LPWStr)]String jarg4, bool jarg5);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_EnumerateResourceData")]
  public static extern IntPtr AcMapResourceService_EnumerateResourceData(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_GetRepositoryContent")]
  public static extern IntPtr AcMapResourceService_GetRepositoryContent(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_GetRepositoryHeader")]
  public static extern IntPtr AcMapResourceService_GetRepositoryHeader(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_EnumerateReferences")]
  public static extern IntPtr AcMapResourceService_EnumerateReferences(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Handle, handle and string in, handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_GetResourceData")]
  public static extern IntPtr AcMapResourceService_GetResourceData(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Same shape as GetResourceData.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_GetLatestResourceContent")]
  public static extern IntPtr AcMapResourceService_GetLatestResourceContent(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3);

  /// <summary>
  /// Releases the native service.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapResourceService")]
  public static extern void delete_AcMapResourceService(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceService_GetGlobalResourceId")]
  public static extern IntPtr AcMapResourceService_GetGlobalResourceId(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Selection constructor _0 with a single handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapSelection__SWIG_0")]
  public static extern IntPtr new_AcMapSelection__SWIG_0(IntPtr jarg1);

  /// <summary>
  /// Constructor _1 adds a UTF-16 string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapSelection__SWIG_1")]
  public static extern IntPtr new_AcMapSelection__SWIG_1(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Ends with a bool, sent as 0 or 1.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSelection_GetSelectedFeatures__SWIG_0")]
  public static extern IntPtr AcMapSelection_GetSelectedFeatures__SWIG_0(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, bool jarg4);

  /// <summary>
  /// Ends with a handle instead of the bool.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSelection_GetSelectedFeatures__SWIG_1")]
  public static extern IntPtr AcMapSelection_GetSelectedFeatures__SWIG_1(IntPtr jarg1, IntPtr jarg2, [MarshalAs(UnmanagedType.LPWStr)]String jarg3, IntPtr jarg4);

  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapSelection")]
  public static extern void delete_AcMapSelection(IntPtr jarg1);

  /// <summary>
  /// The service is chosen by a 32-bit int, with no named values declared here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapServiceFactory_GetServiceInternal")]
  public static extern IntPtr AcMapServiceFactory_GetServiceInternal(int jarg1);

  /// <summary>
  /// Releases the native factory.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapServiceFactory")]
  public static extern void delete_AcMapServiceFactory(IntPtr jarg1);

  /// <summary>
  /// Same member set as the MgPrintLayoutElementCollection entries above; the count is read fresh
  /// on every call.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_GetCount")]
  public static extern int AcMapMapCollection_GetCount(IntPtr jarg1);

  /// <summary>
  /// Selects by an int argument.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_GetItem__SWIG_0")]
  public static extern IntPtr AcMapMapCollection_GetItem__SWIG_0(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Selects by a string; null is sent as a null pointer.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_GetItem__SWIG_1")]
  public static extern IntPtr AcMapMapCollection_GetItem__SWIG_1(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Int slot plus item handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_SetItem")]
  public static extern void AcMapMapCollection_SetItem(IntPtr jarg1, int jarg2, IntPtr jarg3);

  /// <summary>
  /// Appends by handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_Add")]
  public static extern void AcMapMapCollection_Add(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Int slot plus item handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_Insert")]
  public static extern void AcMapMapCollection_Insert(IntPtr jarg1, int jarg2, IntPtr jarg3);

  /// <summary>
  /// Collection handle only.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_Clear")]
  public static extern void AcMapMapCollection_Clear(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_Remove")]
  public static extern bool AcMapMapCollection_Remove(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Int slot only, no result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_RemoveAt")]
  public static extern void AcMapMapCollection_RemoveAt(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Contains by string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_Contains__SWIG_0")]
  public static extern bool AcMapMapCollection_Contains__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Contains by handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_Contains__SWIG_1")]
  public static extern bool AcMapMapCollection_Contains__SWIG_1(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Index lookup by string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_IndexOf__SWIG_0")]
  public static extern int AcMapMapCollection_IndexOf__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Index lookup by handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollection_IndexOf__SWIG_1")]
  public static extern int AcMapMapCollection_IndexOf__SWIG_1(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native collection.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapMapCollection")]
  public static extern void delete_AcMapMapCollection(IntPtr jarg1);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapManagementService_GetMaps")]
  public static extern IntPtr AcMapMapManagementService_GetMaps(IntPtr jarg1);

  /// <summary>
  /// A string in, a handle out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapManagementService_CreateNewMap")]
  public static extern IntPtr AcMapMapManagementService_CreateNewMap(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Two handles.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapManagementService_SetCurrentMap")]
  public static extern void AcMapMapManagementService_SetCurrentMap(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native service.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapMapManagementService")]
  public static extern void delete_AcMapMapManagementService(IntPtr jarg1);

  /// <summary>
  /// Takes a 64-bit long rather than a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapManagementService_GetInstanceInternal")]
  public static extern IntPtr AcMapMapManagementService_GetInstanceInternal(long jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapManagementService_GetClassId")]
  public static extern int AcMapMapManagementService_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL, and each call crosses into native code.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_ReadNext")]
  public static extern bool AcMapSqlDataReader_ReadNext(IntPtr jarg1);

  /// <summary>
  /// Int count of properties.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetPropertyCount")]
  public static extern int AcMapSqlDataReader_GetPropertyCount(IntPtr jarg1);

  /// <summary>
  /// Takes an int argument and returns the name as an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetPropertyName")]
  public static extern IntPtr AcMapSqlDataReader_GetPropertyName(IntPtr jarg1, int jarg2);

  /// <summary>
  /// String in, int out.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetPropertyIndex")]
  public static extern int AcMapSqlDataReader_GetPropertyIndex(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// By-name overload _0; the _1 overload takes an int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetPropertyType__SWIG_0")]
  public static extern int AcMapSqlDataReader_GetPropertyType__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// By-int overload.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetPropertyType__SWIG_1")]
  public static extern int AcMapSqlDataReader_GetPropertyType__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// The by-name getters (_0) run from here through GetRaster, each taking a UTF-16 string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_IsNull__SWIG_0")]
  public static extern bool AcMapSqlDataReader_IsNull__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetBoolean__SWIG_0")]
  public static extern bool AcMapSqlDataReader_GetBoolean__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// A byte is blittable and is returned as is, giving 0 to 255.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetByte__SWIG_0")]
  public static extern byte AcMapSqlDataReader_GetByte__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns an IntPtr handle, not a System.DateTime.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetDateTime__SWIG_0")]
  public static extern IntPtr AcMapSqlDataReader_GetDateTime__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// A float is returned directly.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetSingle__SWIG_0")]
  public static extern float AcMapSqlDataReader_GetSingle__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// A double is returned directly.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetDouble__SWIG_0")]
  public static extern double AcMapSqlDataReader_GetDouble__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// A short limits the value to the range −32,768 to 32,767.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetInt16__SWIG_0")]
  public static extern short AcMapSqlDataReader_GetInt16__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Int result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetInt32__SWIG_0")]
  public static extern int AcMapSqlDataReader_GetInt32__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// A 64-bit long result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetInt64__SWIG_0")]
  public static extern long AcMapSqlDataReader_GetInt64__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns an IntPtr that the caller must read as text.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetString__SWIG_0")]
  public static extern IntPtr AcMapSqlDataReader_GetString__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetBLOB__SWIG_0")]
  public static extern IntPtr AcMapSqlDataReader_GetBLOB__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetCLOB__SWIG_0")]
  public static extern IntPtr AcMapSqlDataReader_GetCLOB__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetGeometry__SWIG_0")]
  public static extern IntPtr AcMapSqlDataReader_GetGeometry__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetRaster__SWIG_0")]
  public static extern IntPtr AcMapSqlDataReader_GetRaster__SWIG_0(IntPtr jarg1, [MarshalAs(UnmanagedType.LPWStr)]String jarg2);

  /// <summary>
  /// The by-int getters (_1) start here, mirroring the _0 set with an int in place of the string.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_IsNull__SWIG_1")]
  public static extern bool AcMapSqlDataReader_IsNull__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetBoolean__SWIG_1")]
  public static extern bool AcMapSqlDataReader_GetBoolean__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Byte result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetByte__SWIG_1")]
  public static extern byte AcMapSqlDataReader_GetByte__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Returns a handle, not a System.DateTime.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetDateTime__SWIG_1")]
  public static extern IntPtr AcMapSqlDataReader_GetDateTime__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Float result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetSingle__SWIG_1")]
  public static extern float AcMapSqlDataReader_GetSingle__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Double result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetDouble__SWIG_1")]
  public static extern double AcMapSqlDataReader_GetDouble__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Short result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetInt16__SWIG_1")]
  public static extern short AcMapSqlDataReader_GetInt16__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Int result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetInt32__SWIG_1")]
  public static extern int AcMapSqlDataReader_GetInt32__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Long result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetInt64__SWIG_1")]
  public static extern long AcMapSqlDataReader_GetInt64__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Returns an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetString__SWIG_1")]
  public static extern IntPtr AcMapSqlDataReader_GetString__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetBLOB__SWIG_1")]
  public static extern IntPtr AcMapSqlDataReader_GetBLOB__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetCLOB__SWIG_1")]
  public static extern IntPtr AcMapSqlDataReader_GetCLOB__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetGeometry__SWIG_1")]
  public static extern IntPtr AcMapSqlDataReader_GetGeometry__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Returns a handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_GetRaster__SWIG_1")]
  public static extern IntPtr AcMapSqlDataReader_GetRaster__SWIG_1(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Reader handle only; a separate export from delete_AcMapSqlDataReader.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_Close")]
  public static extern void AcMapSqlDataReader_Close(IntPtr jarg1);

  /// <summary>
  /// Returns an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReader_ToXml")]
  public static extern IntPtr AcMapSqlDataReader_ToXml(IntPtr jarg1);

  /// <summary>
  /// Releases the native reader.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapSqlDataReader")]
  public static extern void delete_AcMapSqlDataReader(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgAsyncTask_IsInProgress")]
  public static extern bool MgAsyncTask_IsInProgress(IntPtr jarg1);

  /// <summary>
  /// Task handle only.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgAsyncTask_Cancel")]
  public static extern void MgAsyncTask_Cancel(IntPtr jarg1);

  /// <summary>
  /// Returns only after native code returns, so the calling thread stays blocked for as long as
  /// that takes.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgAsyncTask_Wait")]
  public static extern void MgAsyncTask_Wait(IntPtr jarg1);

  /// <summary>
  /// Releases the native task.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_MgAsyncTask")]
  public static extern void delete_MgAsyncTask(IntPtr jarg1);

  /// <summary>
  /// Class id for this type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgAsyncTask_GetClassId")]
  public static extern int MgAsyncTask_GetClassId(IntPtr jarg1);

  /// <summary>
  /// Same three members as MgAsyncTask, bound to this type's own exports.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapAsyncLayerLoadingTask_IsInProgress")]
  public static extern bool AcMapAsyncLayerLoadingTask_IsInProgress(IntPtr jarg1);

  /// <summary>
  /// Task handle only.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapAsyncLayerLoadingTask_Cancel")]
  public static extern void AcMapAsyncLayerLoadingTask_Cancel(IntPtr jarg1);

  /// <summary>
  /// Blocks the calling thread until the native call returns.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapAsyncLayerLoadingTask_Wait")]
  public static extern void AcMapAsyncLayerLoadingTask_Wait(IntPtr jarg1);

  /// <summary>
  /// Releases the native task.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapAsyncLayerLoadingTask")]
  public static extern void delete_AcMapAsyncLayerLoadingTask(IntPtr jarg1);

  /// <summary>
  /// Int result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetFeatureId")]
  public static extern int AcMapLabelInfo_GetFeatureId(IntPtr jarg1);

  /// <summary>
  /// Double result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetX")]
  public static extern double AcMapLabelInfo_GetX(IntPtr jarg1);

  /// <summary>
  /// Double result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetY")]
  public static extern double AcMapLabelInfo_GetY(IntPtr jarg1);

  /// <summary>
  /// Double result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetRotation")]
  public static extern double AcMapLabelInfo_GetRotation(IntPtr jarg1);

  /// <summary>
  /// Double result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetTextHeight")]
  public static extern double AcMapLabelInfo_GetTextHeight(IntPtr jarg1);

  /// <summary>
  /// Returns an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetText")]
  public static extern IntPtr AcMapLabelInfo_GetText(IntPtr jarg1);

  /// <summary>
  /// A 64-bit long result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetElementId")]
  public static extern long AcMapLabelInfo_GetElementId(IntPtr jarg1);

  /// <summary>
  /// Returns an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetExpr")]
  public static extern IntPtr AcMapLabelInfo_GetExpr(IntPtr jarg1);

  /// <summary>
  /// A short, limited to −32,768 to 32,767.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetVAlign")]
  public static extern short AcMapLabelInfo_GetVAlign(IntPtr jarg1);

  /// <summary>
  /// Short result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetHAlign")]
  public static extern short AcMapLabelInfo_GetHAlign(IntPtr jarg1);

  /// <summary>
  /// Short result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfo_GetTextType")]
  public static extern short AcMapLabelInfo_GetTextType(IntPtr jarg1);

  /// <summary>
  /// Releases the native object.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapLabelInfo")]
  public static extern void delete_AcMapLabelInfo(IntPtr jarg1);

  /// <summary>
  /// Parameterless constructor for the collection.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_new_AcMapLabelInfoCollection")]
  public static extern IntPtr new_AcMapLabelInfoCollection();

  /// <summary>
  /// Int count.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_GetCount")]
  public static extern int AcMapLabelInfoCollection_GetCount(IntPtr jarg1);

  /// <summary>
  /// It has a single GetItem with no suffix and no string form, unlike the map and print layout
  /// collections.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_GetItem")]
  public static extern IntPtr AcMapLabelInfoCollection_GetItem(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Int slot plus item handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_SetItem")]
  public static extern void AcMapLabelInfoCollection_SetItem(IntPtr jarg1, int jarg2, IntPtr jarg3);

  /// <summary>
  /// Appends by handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_Add")]
  public static extern void AcMapLabelInfoCollection_Add(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Int slot plus item handle.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_Insert")]
  public static extern void AcMapLabelInfoCollection_Insert(IntPtr jarg1, int jarg2, IntPtr jarg3);

  /// <summary>
  /// Collection handle only.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_Clear")]
  public static extern void AcMapLabelInfoCollection_Clear(IntPtr jarg1);

  /// <summary>
  /// Reads a 4-byte BOOL.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_Remove")]
  public static extern bool AcMapLabelInfoCollection_Remove(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Int slot only.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_RemoveAt")]
  public static extern void AcMapLabelInfoCollection_RemoveAt(IntPtr jarg1, int jarg2);

  /// <summary>
  /// Contains by handle only; there is no string overload here.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_Contains")]
  public static extern bool AcMapLabelInfoCollection_Contains(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// IndexOf by handle only.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollection_IndexOf")]
  public static extern int AcMapLabelInfoCollection_IndexOf(IntPtr jarg1, IntPtr jarg2);

  /// <summary>
  /// Releases the native collection.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapLabelInfoCollection")]
  public static extern void delete_AcMapLabelInfoCollection(IntPtr jarg1);

  /// <summary>
  /// Takes one object pointer and returns another. The native side does the conversion, which
  /// matters because a C++ conversion to a base type may change the pointer value, so the input
  /// IntPtr cannot be reused in place of the result.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgLockFeaturesToMgFeatureCommand")]
  public static extern IntPtr MgLockFeaturesToMgFeatureCommand(IntPtr objectRef);

  /// <summary>
  /// Same pointer conversion pattern, for the unlock type.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgUnlockFeaturesToMgFeatureCommand")]
  public static extern IntPtr MgUnlockFeaturesToMgFeatureCommand(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion; the result may differ numerically from the input.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementBaseToMgNamedSerializable")]
  public static extern IntPtr MgPrintLayoutElementBaseToMgNamedSerializable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementCollectionToMgCollection")]
  public static extern IntPtr MgPrintLayoutElementCollectionToMgCollection(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutElementFactoryBaseToMgDisposable")]
  public static extern IntPtr MgPrintLayoutElementFactoryBaseToMgDisposable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutBaseToMgResource")]
  public static extern IntPtr MgPrintLayoutBaseToMgResource(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPrintLayoutServiceBaseToMgService")]
  public static extern IntPtr MgPrintLayoutServiceBaseToMgService(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPropertyMappingToMgSerializable")]
  public static extern IntPtr MgPropertyMappingToMgSerializable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgPropertyMappingCollectionToMgCollection")]
  public static extern IntPtr MgPropertyMappingCollectionToMgCollection(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgMapViewToMgSerializable")]
  public static extern IntPtr MgMapViewToMgSerializable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgMapViewportBaseToMgPrintLayoutElementBase")]
  public static extern IntPtr MgMapViewportBaseToMgPrintLayoutElementBase(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapDisplayManagementServiceToMgService")]
  public static extern IntPtr AcMapDisplayManagementServiceToMgService(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEventArgsToMgGuardDisposable")]
  public static extern IntPtr AcMapEventArgsToMgGuardDisposable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapResourceEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMappingEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapMappingEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Its target is another event-arguments type rather than AcMapEventArgs, so reaching the top of
  /// the chain takes two conversions.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapObjectModifiedEventArgsToAcMapMappingEventArgs")]
  public static extern IntPtr AcMapMapObjectModifiedEventArgsToAcMapMappingEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeAddedEventArgsToAcMapEventArgs")]
  public static extern IntPtr FeatureInstanceToBeAddedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceAddedEventArgsToAcMapEventArgs")]
  public static extern IntPtr FeatureInstanceAddedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeModifiedEventArgsToAcMapEventArgs")]
  public static extern IntPtr FeatureInstanceToBeModifiedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceModifiedEventArgsToAcMapEventArgs")]
  public static extern IntPtr FeatureInstanceModifiedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceToBeRemovedEventArgsToAcMapEventArgs")]
  public static extern IntPtr FeatureInstanceToBeRemovedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_FeatureInstanceRemovedEventArgsToAcMapEventArgs")]
  public static extern IntPtr FeatureInstanceRemovedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapFeatureEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Converts to AcMapFeatureEventArgs, itself convertible to AcMapEventArgs through the entry
  /// above.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToBeEventArgsToAcMapFeatureEventArgs")]
  public static extern IntPtr AcMapFeatureToBeEventArgsToAcMapFeatureEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLongTransactionEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapLongTransactionEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Converts to AcMapLongTransactionEventArgs, one level below AcMapEventArgs.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLongTransactionToBeEventArgsToAcMapLongTransactionEventArgs")]
  public static extern IntPtr AcMapLongTransactionToBeEventArgsToAcMapLongTransactionEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutElementEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapPrintLayoutElementEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Converts to AcMapMappingEventArgs.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapChangeEventArgsToAcMapMappingEventArgs")]
  public static extern IntPtr AcMapMapChangeEventArgsToAcMapMappingEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_LayerCacheLoadingStartedEventArgsToAcMapEventArgs")]
  public static extern IntPtr LayerCacheLoadingStartedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_LayerCacheLoadingEndedEventArgsToAcMapEventArgs")]
  public static extern IntPtr LayerCacheLoadingEndedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AllLayerLoadingFinishedEventArgsToAcMapEventArgs")]
  public static extern IntPtr AllLayerLoadingFinishedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapEditingEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Converts to AcMapEditingEventArgs.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapGripEditEventArgsToAcMapEditingEventArgs")]
  public static extern IntPtr AcMapGripEditEventArgsToAcMapEditingEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapActionHandledEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapActionHandledEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Converts to AcMapActionHandledEventArgs.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapCommandInvokedEventArgsToAcMapActionHandledEventArgs")]
  public static extern IntPtr AcMapCommandInvokedEventArgsToAcMapActionHandledEventArgs(IntPtr objectRef);

  /// <summary>
  /// Converts to AcMapActionHandledEventArgs as well.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapContextMenuItemEventArgsToAcMapActionHandledEventArgs")]
  public static extern IntPtr AcMapContextMenuItemEventArgsToAcMapActionHandledEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_SchemaEditorOpeningEventArgsToAcMapEventArgs")]
  public static extern IntPtr SchemaEditorOpeningEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkCommandEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapBulkCommandEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapBulkFeaturesToBeErasedEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapBulkFeaturesToBeErasedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingCloningSupportedEventArgsToAcMapEventArgs")]
  public static extern IntPtr AcMapEditingCloningSupportedEventArgsToAcMapEventArgs(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureToMgGuardDisposable")]
  public static extern IntPtr AcMapFeatureToMgGuardDisposable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureEntityServiceToMgService")]
  public static extern IntPtr AcMapFeatureEntityServiceToMgService(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureServiceToMgFeatureService")]
  public static extern IntPtr AcMapFeatureServiceToMgFeatureService(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureTransactionToMgTransaction")]
  public static extern IntPtr AcMapFeatureTransactionToMgTransaction(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapViewportToMgMapViewportBase")]
  public static extern IntPtr AcMapMapViewportToMgMapViewportBase(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutToMgPrintLayoutBase")]
  public static extern IntPtr AcMapPrintLayoutToMgPrintLayoutBase(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapPrintLayoutServiceToMgPrintLayoutServiceBase")]
  public static extern IntPtr AcMapPrintLayoutServiceToMgPrintLayoutServiceBase(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapFeatureAcquisitionOptionsToMgGuardDisposable")]
  public static extern IntPtr AcMapFeatureAcquisitionOptionsToMgGuardDisposable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapEditingServiceToMgService")]
  public static extern IntPtr AcMapEditingServiceToMgService(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapIdentityCollectionToMgPropertyCollection")]
  public static extern IntPtr AcMapIdentityCollectionToMgPropertyCollection(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerToMgLayerBase")]
  public static extern IntPtr AcMapLayerToMgLayerBase(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerOrientationPropertiesToMgGuardDisposable")]
  public static extern IntPtr AcMapLayerOrientationPropertiesToMgGuardDisposable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLayerGroupToMgLayerGroup")]
  public static extern IntPtr AcMapLayerGroupToMgLayerGroup(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapToMgMapBase")]
  public static extern IntPtr AcMapMapToMgMapBase(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapResourceServiceToMgResourceService")]
  public static extern IntPtr AcMapResourceServiceToMgResourceService(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSelectionToMgSelectionBase")]
  public static extern IntPtr AcMapSelectionToMgSelectionBase(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapCollectionToMgGuardDisposable")]
  public static extern IntPtr AcMapMapCollectionToMgGuardDisposable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapMapManagementServiceToMgService")]
  public static extern IntPtr AcMapMapManagementServiceToMgService(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapSqlDataReaderToMgSqlDataReader")]
  public static extern IntPtr AcMapSqlDataReaderToMgSqlDataReader(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_MgAsyncTaskToMgDisposable")]
  public static extern IntPtr MgAsyncTaskToMgDisposable(IntPtr objectRef);

  /// <summary>
  /// Converts to MgAsyncTask, which MgAsyncTaskToMgDisposable can convert one step further.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapAsyncLayerLoadingTaskToMgAsyncTask")]
  public static extern IntPtr AcMapAsyncLayerLoadingTaskToMgAsyncTask(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoToMgGuardDisposable")]
  public static extern IntPtr AcMapLabelInfoToMgGuardDisposable(IntPtr objectRef);

  /// <summary>
  /// Pointer conversion.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_AcMapLabelInfoCollectionToMgGuardDisposable")]
  public static extern IntPtr AcMapLabelInfoCollectionToMgGuardDisposable(IntPtr objectRef);

  /// <summary>
  /// Its export name has no CSharp_ prefix, unlike every other stub. It accepts any object pointer
  /// rather than one bound to a type and returns a 32-bit int.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="getClassId")]
  public static extern int getClassId(IntPtr objectRef);
  /// <summary>
  /// Also unprefixed; the class name comes back as a raw IntPtr that the caller must read.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="getClassName")]
  public static extern IntPtr getClassName(IntPtr objectRef);
  /// <summary>
  /// Unprefixed like getClassName, and it also returns an IntPtr.
  /// </summary>
  [DllImport("AcMapApiStubs", EntryPoint="getNameSpace")]
  public static extern IntPtr getNameSpace(IntPtr objectRef);
  
  /// <summary>
  /// Static slot of the callback delegate type. A delegate passed to native code becomes a function
  /// pointer, and the runtime does not track that native copy. The delegate must stay reachable
  /// from managed code for as long as native code may call it, which a static field can provide.
  /// </summary>
  private static AcMapEditingService_FeatureToBeDigitized_Delegate AcMapEditingService_FeatureToBeDigitized_Delegate_inst;
	
  /// <summary>
  /// Registration is bound to AcMapApiEvents, not AcMapApiStubs, so that library is loaded on the
  /// first registration call and can fail independently of the stubs. The delegate argument is
  /// marshaled as a function pointer.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_FeatureToBeDigitized")]
  public static extern void SWIGRegisterAcMapEditingService_FeatureToBeDigitized(AcMapEditingService_FeatureToBeDigitized_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the digitized callback.
  /// </summary>
  private static AcMapEditingService_FeatureDigitized_Delegate AcMapEditingService_FeatureDigitized_Delegate_inst;
	
  /// <summary>
  /// Registers the digitized callback with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_FeatureDigitized")]
  public static extern void SWIGRegisterAcMapEditingService_FeatureDigitized(AcMapEditingService_FeatureDigitized_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the cancel callback.
  /// </summary>
  private static AcMapEditingService_FeatureDigitizeCanceled_Delegate AcMapEditingService_FeatureDigitizeCanceled_Delegate_inst;
	
  /// <summary>
  /// Registers the cancel callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_FeatureDigitizeCanceled")]
  public static extern void SWIGRegisterAcMapEditingService_FeatureDigitizeCanceled(AcMapEditingService_FeatureDigitizeCanceled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the update callback.
  /// </summary>
  private static AcMapEditingService_FeatureDigitizeUpdated_Delegate AcMapEditingService_FeatureDigitizeUpdated_Delegate_inst;
	
  /// <summary>
  /// Registers the update callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_FeatureDigitizeUpdated")]
  public static extern void SWIGRegisterAcMapEditingService_FeatureDigitizeUpdated(AcMapEditingService_FeatureDigitizeUpdated_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the to-be-grip-edited callback.
  /// </summary>
  private static AcMapEditingService_FeatureToBeGripEdited_Delegate AcMapEditingService_FeatureToBeGripEdited_Delegate_inst;
	
  /// <summary>
  /// Registers the to-be-grip-edited callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_FeatureToBeGripEdited")]
  public static extern void SWIGRegisterAcMapEditingService_FeatureToBeGripEdited(AcMapEditingService_FeatureToBeGripEdited_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the grip-begin callback.
  /// </summary>
  private static AcMapEditingService_GripEditBegin_Delegate AcMapEditingService_GripEditBegin_Delegate_inst;
	
  /// <summary>
  /// Registers the grip-begin callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_GripEditBegin")]
  public static extern void SWIGRegisterAcMapEditingService_GripEditBegin(AcMapEditingService_GripEditBegin_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the grip-drag callback.
  /// </summary>
  private static AcMapEditingService_GripEditDrag_Delegate AcMapEditingService_GripEditDrag_Delegate_inst;
	
  /// <summary>
  /// Registers the grip-drag callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_GripEditDrag")]
  public static extern void SWIGRegisterAcMapEditingService_GripEditDrag(AcMapEditingService_GripEditDrag_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the grip-end callback.
  /// </summary>
  private static AcMapEditingService_GripEditEnd_Delegate AcMapEditingService_GripEditEnd_Delegate_inst;
	
  /// <summary>
  /// Registers the grip-end callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_GripEditEnd")]
  public static extern void SWIGRegisterAcMapEditingService_GripEditEnd(AcMapEditingService_GripEditEnd_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the command-invoked callback.
  /// </summary>
  private static AcMapEditingService_CreateCommandInvoked_Delegate AcMapEditingService_CreateCommandInvoked_Delegate_inst;
	
  /// <summary>
  /// Registers the command-invoked callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_CreateCommandInvoked")]
  public static extern void SWIGRegisterAcMapEditingService_CreateCommandInvoked(AcMapEditingService_CreateCommandInvoked_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the context-menu callback.
  /// </summary>
  private static AcMapEditingService_MapAppendContextMenu_Delegate AcMapEditingService_MapAppendContextMenu_Delegate_inst;
	
  /// <summary>
  /// Registers the context-menu callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_MapAppendContextMenu")]
  public static extern void SWIGRegisterAcMapEditingService_MapAppendContextMenu(AcMapEditingService_MapAppendContextMenu_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the bulk-start callback.
  /// </summary>
  private static AcMapEditingService_BulkCommandStarted_Delegate AcMapEditingService_BulkCommandStarted_Delegate_inst;
	
  /// <summary>
  /// Registers the bulk-start callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_BulkCommandStarted")]
  public static extern void SWIGRegisterAcMapEditingService_BulkCommandStarted(AcMapEditingService_BulkCommandStarted_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the bulk-end callback.
  /// </summary>
  private static AcMapEditingService_BulkCommandEndedOrCancelled_Delegate AcMapEditingService_BulkCommandEndedOrCancelled_Delegate_inst;
	
  /// <summary>
  /// Registers the bulk-end callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_BulkCommandEndedOrCancelled")]
  public static extern void SWIGRegisterAcMapEditingService_BulkCommandEndedOrCancelled(AcMapEditingService_BulkCommandEndedOrCancelled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the bulk-erase callback.
  /// </summary>
  private static AcMapEditingService_BulkFeaturesToBeErased_Delegate AcMapEditingService_BulkFeaturesToBeErased_Delegate_inst;
	
  /// <summary>
  /// Registers the bulk-erase callback.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_BulkFeaturesToBeErased")]
  public static extern void SWIGRegisterAcMapEditingService_BulkFeaturesToBeErased(AcMapEditingService_BulkFeaturesToBeErased_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot for the cloning-supported callback.
  /// </summary>
  private static AcMapEditingService_IsEditingCloningSupported_Delegate AcMapEditingService_IsEditingCloningSupported_Delegate_inst;
	
  /// <summary>
  /// Registers the cloning-supported callback, the last of the editing service registrations.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapEditingService_IsEditingCloningSupported")]
  public static extern void SWIGRegisterAcMapEditingService_IsEditingCloningSupported(AcMapEditingService_IsEditingCloningSupported_Delegate eventDelegate);

  /// <summary>
  /// First feature service delegate slot; it follows the same keep-reachable rule as the editing
  /// service slots.
  /// </summary>
  private static AcMapFeatureService_FeatureToBeInserted_Delegate AcMapFeatureService_FeatureToBeInserted_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureToBeInserted")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureToBeInserted(AcMapFeatureService_FeatureToBeInserted_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureInserted_Delegate AcMapFeatureService_FeatureInserted_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureInserted")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureInserted(AcMapFeatureService_FeatureInserted_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureInsertCancelled_Delegate AcMapFeatureService_FeatureInsertCancelled_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureInsertCancelled")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureInsertCancelled(AcMapFeatureService_FeatureInsertCancelled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureToBeUpdated_Delegate AcMapFeatureService_FeatureToBeUpdated_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureToBeUpdated")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureToBeUpdated(AcMapFeatureService_FeatureToBeUpdated_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureUpdated_Delegate AcMapFeatureService_FeatureUpdated_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureUpdated")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureUpdated(AcMapFeatureService_FeatureUpdated_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureUpdateCancelled_Delegate AcMapFeatureService_FeatureUpdateCancelled_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureUpdateCancelled")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureUpdateCancelled(AcMapFeatureService_FeatureUpdateCancelled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureToBeDeleted_Delegate AcMapFeatureService_FeatureToBeDeleted_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureToBeDeleted")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureToBeDeleted(AcMapFeatureService_FeatureToBeDeleted_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureDeleted_Delegate AcMapFeatureService_FeatureDeleted_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureDeleted")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureDeleted(AcMapFeatureService_FeatureDeleted_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureDeleteCancelled_Delegate AcMapFeatureService_FeatureDeleteCancelled_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureDeleteCancelled")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureDeleteCancelled(AcMapFeatureService_FeatureDeleteCancelled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_LongTransactionToBeActivated_Delegate AcMapFeatureService_LongTransactionToBeActivated_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_LongTransactionToBeActivated")]
  public static extern void SWIGRegisterAcMapFeatureService_LongTransactionToBeActivated(AcMapFeatureService_LongTransactionToBeActivated_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_LongTransactionActivated_Delegate AcMapFeatureService_LongTransactionActivated_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_LongTransactionActivated")]
  public static extern void SWIGRegisterAcMapFeatureService_LongTransactionActivated(AcMapFeatureService_LongTransactionActivated_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_LongTransactionActivateCancelled_Delegate AcMapFeatureService_LongTransactionActivateCancelled_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_LongTransactionActivateCancelled")]
  public static extern void SWIGRegisterAcMapFeatureService_LongTransactionActivateCancelled(AcMapFeatureService_LongTransactionActivateCancelled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureSourceAdded_Delegate AcMapFeatureService_FeatureSourceAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureSourceAdded")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureSourceAdded(AcMapFeatureService_FeatureSourceAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureSourceRemoved_Delegate AcMapFeatureService_FeatureSourceRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureSourceRemoved")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureSourceRemoved(AcMapFeatureService_FeatureSourceRemoved_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureSourceConnected_Delegate AcMapFeatureService_FeatureSourceConnected_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureSourceConnected")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureSourceConnected(AcMapFeatureService_FeatureSourceConnected_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapFeatureService_FeatureSourceDisconnected_Delegate AcMapFeatureService_FeatureSourceDisconnected_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents, the last of the feature service registrations.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapFeatureService_FeatureSourceDisconnected")]
  public static extern void SWIGRegisterAcMapFeatureService_FeatureSourceDisconnected(AcMapFeatureService_FeatureSourceDisconnected_Delegate eventDelegate);

  /// <summary>
  /// First map delegate slot.
  /// </summary>
  private static AcMapMap_GroupAdded_Delegate AcMapMap_GroupAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_GroupAdded")]
  public static extern void SWIGRegisterAcMapMap_GroupAdded(AcMapMap_GroupAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_GroupRemoved_Delegate AcMapMap_GroupRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_GroupRemoved")]
  public static extern void SWIGRegisterAcMapMap_GroupRemoved(AcMapMap_GroupRemoved_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_GroupModified_Delegate AcMapMap_GroupModified_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_GroupModified")]
  public static extern void SWIGRegisterAcMapMap_GroupModified(AcMapMap_GroupModified_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_LayerAdded_Delegate AcMapMap_LayerAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_LayerAdded")]
  public static extern void SWIGRegisterAcMapMap_LayerAdded(AcMapMap_LayerAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_LayerRemoved_Delegate AcMapMap_LayerRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_LayerRemoved")]
  public static extern void SWIGRegisterAcMapMap_LayerRemoved(AcMapMap_LayerRemoved_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_LayerModified_Delegate AcMapMap_LayerModified_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_LayerModified")]
  public static extern void SWIGRegisterAcMapMap_LayerModified(AcMapMap_LayerModified_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_LayerInitialized_Delegate AcMapMap_LayerInitialized_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_LayerInitialized")]
  public static extern void SWIGRegisterAcMapMap_LayerInitialized(AcMapMap_LayerInitialized_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_LayerCacheLoadingStarted_Delegate AcMapMap_LayerCacheLoadingStarted_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_LayerCacheLoadingStarted")]
  public static extern void SWIGRegisterAcMapMap_LayerCacheLoadingStarted(AcMapMap_LayerCacheLoadingStarted_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_LayerCacheLoadingEnded_Delegate AcMapMap_LayerCacheLoadingEnded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_LayerCacheLoadingEnded")]
  public static extern void SWIGRegisterAcMapMap_LayerCacheLoadingEnded(AcMapMap_LayerCacheLoadingEnded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_AllLayerLoadingFinished_Delegate AcMapMap_AllLayerLoadingFinished_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_AllLayerLoadingFinished")]
  public static extern void SWIGRegisterAcMapMap_AllLayerLoadingFinished(AcMapMap_AllLayerLoadingFinished_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_FeatureInstanceToBeAdded_Delegate AcMapMap_FeatureInstanceToBeAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_FeatureInstanceToBeAdded")]
  public static extern void SWIGRegisterAcMapMap_FeatureInstanceToBeAdded(AcMapMap_FeatureInstanceToBeAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_FeatureInstanceAdded_Delegate AcMapMap_FeatureInstanceAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_FeatureInstanceAdded")]
  public static extern void SWIGRegisterAcMapMap_FeatureInstanceAdded(AcMapMap_FeatureInstanceAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_FeatureInstanceToBeModified_Delegate AcMapMap_FeatureInstanceToBeModified_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_FeatureInstanceToBeModified")]
  public static extern void SWIGRegisterAcMapMap_FeatureInstanceToBeModified(AcMapMap_FeatureInstanceToBeModified_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_FeatureInstanceModified_Delegate AcMapMap_FeatureInstanceModified_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_FeatureInstanceModified")]
  public static extern void SWIGRegisterAcMapMap_FeatureInstanceModified(AcMapMap_FeatureInstanceModified_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_FeatureInstanceToBeRemoved_Delegate AcMapMap_FeatureInstanceToBeRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_FeatureInstanceToBeRemoved")]
  public static extern void SWIGRegisterAcMapMap_FeatureInstanceToBeRemoved(AcMapMap_FeatureInstanceToBeRemoved_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_FeatureInstanceRemoved_Delegate AcMapMap_FeatureInstanceRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_FeatureInstanceRemoved")]
  public static extern void SWIGRegisterAcMapMap_FeatureInstanceRemoved(AcMapMap_FeatureInstanceRemoved_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMap_SchemaEditorOpening_Delegate AcMapMap_SchemaEditorOpening_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMap_SchemaEditorOpening")]
  public static extern void SWIGRegisterAcMapMap_SchemaEditorOpening(AcMapMap_SchemaEditorOpening_Delegate eventDelegate);

  /// <summary>
  /// First map management service delegate slot.
  /// </summary>
  private static AcMapMapManagementService_MapAdded_Delegate AcMapMapManagementService_MapAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMapManagementService_MapAdded")]
  public static extern void SWIGRegisterAcMapMapManagementService_MapAdded(AcMapMapManagementService_MapAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMapManagementService_MapRemoved_Delegate AcMapMapManagementService_MapRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMapManagementService_MapRemoved")]
  public static extern void SWIGRegisterAcMapMapManagementService_MapRemoved(AcMapMapManagementService_MapRemoved_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMapManagementService_MapToBecomeCurrent_Delegate AcMapMapManagementService_MapToBecomeCurrent_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMapManagementService_MapToBecomeCurrent")]
  public static extern void SWIGRegisterAcMapMapManagementService_MapToBecomeCurrent(AcMapMapManagementService_MapToBecomeCurrent_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMapManagementService_MapBecameCurrent_Delegate AcMapMapManagementService_MapBecameCurrent_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMapManagementService_MapBecameCurrent")]
  public static extern void SWIGRegisterAcMapMapManagementService_MapBecameCurrent(AcMapMapManagementService_MapBecameCurrent_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapMapManagementService_MapRenamed_Delegate AcMapMapManagementService_MapRenamed_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapMapManagementService_MapRenamed")]
  public static extern void SWIGRegisterAcMapMapManagementService_MapRenamed(AcMapMapManagementService_MapRenamed_Delegate eventDelegate);

  /// <summary>
  /// First print layout delegate slot.
  /// </summary>
  private static AcMapPrintLayout_PrintLayoutElementToBeAdded_Delegate AcMapPrintLayout_PrintLayoutElementToBeAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapPrintLayout_PrintLayoutElementToBeAdded")]
  public static extern void SWIGRegisterAcMapPrintLayout_PrintLayoutElementToBeAdded(AcMapPrintLayout_PrintLayoutElementToBeAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapPrintLayout_PrintLayoutElementToBeRemoved_Delegate AcMapPrintLayout_PrintLayoutElementToBeRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapPrintLayout_PrintLayoutElementToBeRemoved")]
  public static extern void SWIGRegisterAcMapPrintLayout_PrintLayoutElementToBeRemoved(AcMapPrintLayout_PrintLayoutElementToBeRemoved_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapPrintLayout_PrintLayoutElementAdded_Delegate AcMapPrintLayout_PrintLayoutElementAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapPrintLayout_PrintLayoutElementAdded")]
  public static extern void SWIGRegisterAcMapPrintLayout_PrintLayoutElementAdded(AcMapPrintLayout_PrintLayoutElementAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapPrintLayout_PrintLayoutElementRemoved_Delegate AcMapPrintLayout_PrintLayoutElementRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapPrintLayout_PrintLayoutElementRemoved")]
  public static extern void SWIGRegisterAcMapPrintLayout_PrintLayoutElementRemoved(AcMapPrintLayout_PrintLayoutElementRemoved_Delegate eventDelegate);

  /// <summary>
  /// First resource service delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceToBeAdded_Delegate AcMapResourceService_ResourceToBeAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceToBeAdded")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceToBeAdded(AcMapResourceService_ResourceToBeAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceAdditionCancelled_Delegate AcMapResourceService_ResourceAdditionCancelled_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceAdditionCancelled")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceAdditionCancelled(AcMapResourceService_ResourceAdditionCancelled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceAdded_Delegate AcMapResourceService_ResourceAdded_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceAdded")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceAdded(AcMapResourceService_ResourceAdded_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceToBeModified_Delegate AcMapResourceService_ResourceToBeModified_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceToBeModified")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceToBeModified(AcMapResourceService_ResourceToBeModified_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceModificationCancelled_Delegate AcMapResourceService_ResourceModificationCancelled_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceModificationCancelled")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceModificationCancelled(AcMapResourceService_ResourceModificationCancelled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceModified_Delegate AcMapResourceService_ResourceModified_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceModified")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceModified(AcMapResourceService_ResourceModified_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceToBeRemoved_Delegate AcMapResourceService_ResourceToBeRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceToBeRemoved")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceToBeRemoved(AcMapResourceService_ResourceToBeRemoved_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceRemovalCancelled_Delegate AcMapResourceService_ResourceRemovalCancelled_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceRemovalCancelled")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceRemovalCancelled(AcMapResourceService_ResourceRemovalCancelled_Delegate eventDelegate);

  /// <summary>
  /// Static delegate slot.
  /// </summary>
  private static AcMapResourceService_ResourceRemoved_Delegate AcMapResourceService_ResourceRemoved_Delegate_inst;
	
  /// <summary>
  /// Registers with AcMapApiEvents, the last registration in the class.
  /// </summary>
  [DllImport("AcMapApiEvents", EntryPoint="CSharp_RegisterAcMapResourceService_ResourceRemoved")]
  public static extern void SWIGRegisterAcMapResourceService_ResourceRemoved(AcMapResourceService_ResourceRemoved_Delegate eventDelegate);

  /// <summary>
  /// One process-wide flag that starts false; being static and unsynchronized, concurrent readers
  /// and writers on different threads are not coordinated by anything declared here.
  /// </summary>
  private static bool eventCallbackRegistered = false;
}
}
