/*
 * Bridges native callbacks to managed objects. createObject turns a native pointer and a numeric
 * class id into a managed wrapper, finding the wrapper Type by reflection over loaded assemblies
 * and caching it in classMap. RegisterWrapper and UnregisterWrapper keep cppToWrappers, which maps
 * each native pointer to the set of managed wrappers registered for it. Each event handler below
 * first wraps its native argument pointer through createObject. It then looks up the wrappers
 * registered for the event source pointer and calls the matching On method on each one. A source
 * pointer reaches managed code only while at least one wrapper is registered for it.
 */
namespace OSGeo.MapGuide {
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Reflection;

internal partial class MapApiPINVOKE {
  /// <summary>
  /// Resolves the managed Type for class id and builds an instance around cPtr. Types are cached
  /// per id in classMap, so the reflection search below runs only on the first call for an id, or
  /// again while an id's type has not been found. The result is null when no type can be resolved,
  /// so callers that cast the result get null rather than an exception.
  /// </summary>
  public static object createObject(int id, IntPtr nameSpaceNamePtr, IntPtr classNamePtr, IntPtr cPtr, bool ownMemory) {
    // The cache hit path: a Type stored here by an earlier call skips all name building and
    // assembly scanning.
    Type type = classMap[id] as Type;
    if (type == null) {
      // A name registered in classNameMap for this id takes precedence over the names reported by
      // the native side.
      string typeName = classNameMap[id] as string;
      if (string.IsNullOrEmpty(typeName)) {
        // The namespace and class name are read as ANSI C strings and joined with a dot. For
        // example, a namespace of "Geo" and a class of "Layer" give the full type name
        // "Geo.Layer", which is the form Assembly.GetType expects.
        string ns = Marshal.PtrToStringAnsi(nameSpaceNamePtr);
        typeName = ns + "." + Marshal.PtrToStringAnsi(classNamePtr);
      }

      // Only assemblies already loaded into the current AppDomain are searched. Nothing is loaded
      // on demand, so a wrapper type in an assembly that has not been loaded yet is not found.
      Assembly[] assemLibs = AppDomain.CurrentDomain.GetAssemblies();
      foreach (var libAssamble in assemLibs) {
        // AssemblyName is parsed from the full display name so that only the simple name (without
        // version, culture or key token) is used as the lookup key.
        var assName = new AssemblyName(libAssamble.FullName);
        // Assemblies whose simple name has a non-empty entry in assemblyNameMap are searched
        // first. The first one that defines typeName wins, so the enumeration order of loaded
        // assemblies decides between duplicates.
        var fileName = assemblyNameMap[assName.Name] as string;
        if (!string.IsNullOrEmpty(fileName)) {
          // Passing false makes GetType return null instead of throwing when the assembly has no
          // type of that name.
          type = libAssamble.GetType(typeName, false);
          if (type != null) {
            // Caching here means later events with the same id resolve to the same Type even if
            // another loaded assembly also defines the name.
            classMap[id] = type;
            break;
          }
        }
      }

      //this is fallback for searching the type
      //in application assambles
      if (type == null) {
        // Every loaded assembly is tried here, including ones not listed in assemblyNameMap. The
        // first match is cached the same way as above.
        foreach (var assamble in assemLibs) {
          type = assamble.GetType(typeName, false);
          if (type != null) {
            classMap[id] = type;
            break;
          }
        }
      }
    }

    // An unresolved type is not cached, so the next call with this id repeats the whole search.
    if (type == null) {
      return null;
    }

    // The wrapper type must have a constructor accepting the native pointer followed by the
    // ownership flag, in that order.
    object[] param = new object[2];
    param[0] = cPtr;
    param[1] = ownMemory;
    // Activator.CreateInstance picks the constructor whose parameters match an IntPtr and a bool.
    // It throws MissingMethodException if there is none, and any exception raised by the
    // constructor is rethrown wrapped in TargetInvocationException.
    object ret = Activator.CreateInstance(type, param);
    return ret;
  }

  /// <summary>
  /// Records wrapper as one of the managed objects standing for cPtr. Several wrappers may share
  /// one native pointer, and each of them receives that pointer's events.
  /// </summary>
  public static void RegisterWrapper(IntPtr cPtr, object wrapper) {
    Hashtable wrappers = (Hashtable)cppToWrappers[cPtr];
    if (wrappers == null) {
      // The per-pointer set is created lazily on first registration, so pointers with no wrappers
      // take no entry in cppToWrappers.
      wrappers = new Hashtable();
      cppToWrappers[cPtr] = wrappers;
    }
    // The inner Hashtable is used as a set: only the keys matter and the value is always true.
    // Registering the same wrapper twice overwrites its entry, so it is still called once per
    // event.
    wrappers[wrapper] = true;
  }

  /// <summary>
  /// Removes wrapper from the set for cPtr. This undoes RegisterWrapper, and after it the wrapper
  /// no longer receives events raised for that pointer.
  /// </summary>
  public static void UnregisterWrapper(IntPtr cPtr, object wrapper) {
    Hashtable wrappers = (Hashtable)cppToWrappers[cPtr];
    // A pointer that was never registered, or whose set was already dropped, makes this call a
    // no-op.
    if (wrappers == null)
      return;

    // Removing a wrapper that is not in the set leaves it unchanged.
    wrappers.Remove(wrapper);
    // Dropping the emptied set makes later handler lookups for this pointer return null, so they
    // exit early, and it stops the table from keeping one empty set per pointer it has seen.
    if (wrappers.Count == 0)
      cppToWrappers.Remove(cPtr);
  }

  /* Event handlers. */
  public static void OnAcMapEditingService_FeatureToBeDigitized(IntPtr __evtSrc, IntPtr args) {
    // The argument wrapper is built from the args pointer's own class id and names, with true for
    // ownMemory. It is created before the registry is checked, so it exists even when no wrapper
    // listens. If createObject returns null, evt is null and listeners receive null. A resolved
    // type that is not an AcMapEditingEventArgs throws InvalidCastException before any listener
    // runs.
    Autodesk.Gis.Map.Platform.Internal.AcMapEditingEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapEditingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    // Listeners are keyed by the event source pointer, not by the args pointer.
    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    // No registered wrapper for this source means the event is dropped after the args wrapper has
    // been created.
    if (thisories == null)
      return;
    // A shallow copy is enumerated so that a listener which registers or unregisters wrappers for
    // this pointer during the callback does not change the set being walked. Changing a Hashtable
    // while enumerating it makes the enumerator throw InvalidOperationException. Wrappers added
    // during the loop are first called on the next event.
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    // Hashtable key order is unspecified, so listeners run in no defined order. Each key is cast
    // to AcMapEditingService, so a wrapper of another type registered for this pointer throws
    // InvalidCastException. An exception from one listener also stops the calls to the rest.
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnFeatureToBeDigitized(evt);
    }
  }

  /// <summary>
  /// Follows the same create, look up, copy and dispatch sequence as the FeatureToBeDigitized
  /// handler, calling OnFeatureDigitized instead.
  /// </summary>
  public static void OnAcMapEditingService_FeatureDigitized(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapEditingEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapEditingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnFeatureDigitized(evt);
    }
  }

  /// <summary>
  /// Same sequence, dispatching to OnFeatureDigitizeCanceled. The args wrapper is still created
  /// when the source has no listeners.
  /// </summary>
  public static void OnAcMapEditingService_FeatureDigitizeCanceled(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapEditingEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapEditingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnFeatureDigitizeCanceled(evt);
    }
  }

  /// <summary>
  /// Same sequence, dispatching to OnFeatureDigitizeUpdated on every wrapper registered for the
  /// source pointer.
  /// </summary>
  public static void OnAcMapEditingService_FeatureDigitizeUpdated(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapEditingEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapEditingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnFeatureDigitizeUpdated(evt);
    }
  }

  /// <summary>
  /// The grip-edit handlers cast the args wrapper to AcMapGripEditEventArgs. The concrete type is
  /// chosen by the class id read from args, so it must be that type or derive from it, or the cast
  /// throws.
  /// </summary>
  public static void OnAcMapEditingService_FeatureToBeGripEdited(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapGripEditEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapGripEditEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnFeatureToBeGripEdited(evt);
    }
  }

  /// <summary>
  /// Same grip-edit sequence, dispatching to OnGripEditBegin.
  /// </summary>
  public static void OnAcMapEditingService_GripEditBegin(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapGripEditEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapGripEditEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnGripEditBegin(evt);
    }
  }

  /// <summary>
  /// Same grip-edit sequence, dispatching to OnGripEditDrag.
  /// </summary>
  public static void OnAcMapEditingService_GripEditDrag(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapGripEditEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapGripEditEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnGripEditDrag(evt);
    }
  }

  /// <summary>
  /// Same grip-edit sequence, dispatching to OnGripEditEnd.
  /// </summary>
  public static void OnAcMapEditingService_GripEditEnd(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapGripEditEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapGripEditEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnGripEditEnd(evt);
    }
  }

  /// <summary>
  /// Same sequence with AcMapCommandInvokedEventArgs as the expected args type, dispatching to
  /// OnCreateCommandInvoked.
  /// </summary>
  public static void OnAcMapEditingService_CreateCommandInvoked(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapCommandInvokedEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapCommandInvokedEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnCreateCommandInvoked(evt);
    }
  }

  /// <summary>
  /// Same sequence with AcMapContextMenuItemEventArgs, dispatching to OnMapAppendContextMenu on
  /// each listener.
  /// </summary>
  public static void OnAcMapEditingService_MapAppendContextMenu(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapContextMenuItemEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapContextMenuItemEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnMapAppendContextMenu(evt);
    }
  }

  /// <summary>
  /// Both bulk-command handlers expect AcMapBulkCommandEventArgs. This one dispatches to
  /// OnBulkCommandStarted.
  /// </summary>
  public static void OnAcMapEditingService_BulkCommandStarted(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapBulkCommandEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapBulkCommandEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnBulkCommandStarted(evt);
    }
  }

  /// <summary>
  /// Same bulk-command sequence, dispatching to OnBulkCommandEndedOrCancelled.
  /// </summary>
  public static void OnAcMapEditingService_BulkCommandEndedOrCancelled(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapBulkCommandEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapBulkCommandEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnBulkCommandEndedOrCancelled(evt);
    }
  }

  /// <summary>
  /// Same sequence with AcMapBulkFeaturesToBeErasedEventArgs, dispatching to
  /// OnBulkFeaturesToBeErased.
  /// </summary>
  public static void OnAcMapEditingService_BulkFeaturesToBeErased(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapBulkFeaturesToBeErasedEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapBulkFeaturesToBeErasedEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnBulkFeaturesToBeErased(evt);
    }
  }

  /// <summary>
  /// Same sequence with AcMapEditingCloningSupportedEventArgs. Every listener gets the same args
  /// wrapper, so a value one listener sets on it is visible to the listeners called after it.
  /// </summary>
  public static void OnAcMapEditingService_IsEditingCloningSupported(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.Internal.AcMapEditingCloningSupportedEventArgs evt = (Autodesk.Gis.Map.Platform.Internal.AcMapEditingCloningSupportedEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.Internal.AcMapEditingService)thisory).OnIsEditingCloningSupported(evt);
    }
  }

  /// <summary>
  /// From here the listeners are cast to AcMapFeatureService instead, so every wrapper registered
  /// for this source pointer must be of that type. This handler expects AcMapFeatureToBeEventArgs
  /// and calls OnFeatureToBeInserted.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureToBeInserted(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureToBeEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureToBeEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureToBeInserted(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapFeatureEventArgs, dispatching to OnFeatureInserted.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureInserted(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureInserted(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapFeatureEventArgs, dispatching to
  /// OnFeatureInsertCancelled.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureInsertCancelled(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureInsertCancelled(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapFeatureToBeEventArgs, dispatching to
  /// OnFeatureToBeUpdated.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureToBeUpdated(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureToBeEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureToBeEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureToBeUpdated(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapFeatureEventArgs, dispatching to OnFeatureUpdated.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureUpdated(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureUpdated(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence, dispatching to OnFeatureUpdateCancelled.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureUpdateCancelled(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureUpdateCancelled(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapFeatureToBeEventArgs, dispatching to
  /// OnFeatureToBeDeleted.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureToBeDeleted(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureToBeEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureToBeEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureToBeDeleted(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapFeatureEventArgs, dispatching to OnFeatureDeleted.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureDeleted(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureDeleted(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence, dispatching to OnFeatureDeleteCancelled.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureDeleteCancelled(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapFeatureEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureDeleteCancelled(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapLongTransactionToBeEventArgs, dispatching to
  /// OnLongTransactionToBeActivated.
  /// </summary>
  public static void OnAcMapFeatureService_LongTransactionToBeActivated(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapLongTransactionToBeEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapLongTransactionToBeEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnLongTransactionToBeActivated(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapLongTransactionEventArgs, dispatching to
  /// OnLongTransactionActivated.
  /// </summary>
  public static void OnAcMapFeatureService_LongTransactionActivated(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapLongTransactionEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapLongTransactionEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnLongTransactionActivated(evt);
    }
  }

  /// <summary>
  /// Same feature-service sequence with AcMapLongTransactionEventArgs, dispatching to
  /// OnLongTransactionActivateCancelled.
  /// </summary>
  public static void OnAcMapFeatureService_LongTransactionActivateCancelled(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapLongTransactionEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapLongTransactionEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnLongTransactionActivateCancelled(evt);
    }
  }

  /// <summary>
  /// The native argument here is named resource, but it is handled exactly like args elsewhere. It
  /// is wrapped as AcMapResourceEventArgs with true for ownMemory, and the result goes to
  /// OnFeatureSourceAdded.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureSourceAdded(IntPtr __evtSrc, IntPtr resource) {
    Autodesk.Gis.Map.Platform.AcMapResourceEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs)createObject(getClassId(resource), getNameSpace(resource), getClassName(resource), resource, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureSourceAdded(evt);
    }
  }

  /// <summary>
  /// Same resource-argument sequence, dispatching to OnFeatureSourceRemoved.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureSourceRemoved(IntPtr __evtSrc, IntPtr resource) {
    Autodesk.Gis.Map.Platform.AcMapResourceEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs)createObject(getClassId(resource), getNameSpace(resource), getClassName(resource), resource, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureSourceRemoved(evt);
    }
  }

  /// <summary>
  /// Same resource-argument sequence, dispatching to OnFeatureSourceConnected.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureSourceConnected(IntPtr __evtSrc, IntPtr resource) {
    Autodesk.Gis.Map.Platform.AcMapResourceEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs)createObject(getClassId(resource), getNameSpace(resource), getClassName(resource), resource, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureSourceConnected(evt);
    }
  }

  /// <summary>
  /// Same resource-argument sequence, dispatching to OnFeatureSourceDisconnected.
  /// </summary>
  public static void OnAcMapFeatureService_FeatureSourceDisconnected(IntPtr __evtSrc, IntPtr resource) {
    Autodesk.Gis.Map.Platform.AcMapResourceEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs)createObject(getClassId(resource), getNameSpace(resource), getClassName(resource), resource, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapFeatureService)thisory).OnFeatureSourceDisconnected(evt);
    }
  }

  /// <summary>
  /// From here the listeners are cast to AcMapMap, so wrappers registered for this source pointer
  /// must be of that type. The group and layer handlers all expect AcMapMappingEventArgs. This one
  /// calls OnGroupAdded.
  /// </summary>
  public static void OnAcMapMap_GroupAdded(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapMappingEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnGroupAdded(evt);
    }
  }

  /// <summary>
  /// Same map sequence, dispatching to OnGroupRemoved.
  /// </summary>
  public static void OnAcMapMap_GroupRemoved(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapMappingEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnGroupRemoved(evt);
    }
  }

  /// <summary>
  /// Same map sequence, dispatching to OnGroupModified.
  /// </summary>
  public static void OnAcMapMap_GroupModified(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapMappingEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnGroupModified(evt);
    }
  }

  /// <summary>
  /// Same map sequence, dispatching to OnLayerAdded.
  /// </summary>
  public static void OnAcMapMap_LayerAdded(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapMappingEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnLayerAdded(evt);
    }
  }

  /// <summary>
  /// Same map sequence, dispatching to OnLayerRemoved.
  /// </summary>
  public static void OnAcMapMap_LayerRemoved(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapMappingEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnLayerRemoved(evt);
    }
  }

  /// <summary>
  /// Same map sequence, dispatching to OnLayerModified.
  /// </summary>
  public static void OnAcMapMap_LayerModified(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapMappingEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnLayerModified(evt);
    }
  }

  /// <summary>
  /// Same map sequence, dispatching to OnLayerInitialized.
  /// </summary>
  public static void OnAcMapMap_LayerInitialized(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.AcMapMappingEventArgs evt = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnLayerInitialized(evt);
    }
  }

  /// <summary>
  /// Unlike the other map handlers, this one expects LayerCacheLoadingStartedEventArgs and calls
  /// OnLayerCacheLoadingStarted.
  /// </summary>
  public static void OnAcMapMap_LayerCacheLoadingStarted(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.LayerCacheLoadingStartedEventArgs evt = (Autodesk.Gis.Map.Platform.LayerCacheLoadingStartedEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnLayerCacheLoadingStarted(evt);
    }
  }

  /// <summary>
  /// Expects LayerCacheLoadingEndedEventArgs and calls OnLayerCacheLoadingEnded, with the same
  /// early exit when the source has no registered wrappers.
  /// </summary>
  public static void OnAcMapMap_LayerCacheLoadingEnded(IntPtr __evtSrc, IntPtr args) {
    Autodesk.Gis.Map.Platform.LayerCacheLoadingEndedEventArgs evt = (Autodesk.Gis.Map.Platform.LayerCacheLoadingEndedEventArgs)createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);

    Hashtable thisories = (Hashtable)cppToWrappers[__evtSrc];
    if (thisories == null)
      return;
    Hashtable cloneThisories = thisories.Clone() as Hashtable;
    foreach (object thisory in cloneThisories.Keys) {
      ((Autodesk.Gis.Map.Platform.AcMapMap)thisory).OnLayerCacheLoadingEnded(evt);
    }
  }
}

}
