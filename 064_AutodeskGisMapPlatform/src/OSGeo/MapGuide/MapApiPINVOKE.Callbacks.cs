/*
 * Routes events raised by native map objects to their managed wrappers, and installs the native
 * hooks that feed those routes. Each On… method gets a native event-source pointer and a native
 * argument pointer; it wraps the arguments once, looks up the managed wrappers recorded for that
 * source in cppToWrappers, and calls the matching instance method on each. RegisterEventCallbacks
 * hands stored callback delegates to the native registration entry points, and only after that can
 * native events reach managed code. The nested SWIGExceptionHelper registers ThrowCustomException,
 * which turns a native exception class name and pointer into a managed exception thrown on the
 * managed side.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Reflection;

namespace OSGeo.MapGuide {

internal partial class MapApiPINVOKE {

  /// <summary>
  /// Wraps the native arguments with createObject, using the class id, namespace and class name
  /// read from that same pointer, and passes true unchanged as the last argument. The cast requires
  /// the created object to be this args type or one derived from it, otherwise InvalidCastException
  /// is thrown. The arguments are wrapped before the wrapper lookup, so they are created even when
  /// no managed object listens on this source.
  /// </summary>
  static public void OnAcMapMap_AllLayerLoadingFinished(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AllLayerLoadingFinishedEventArgs __in_args = (Autodesk.Gis.Map.Platform.AllLayerLoadingFinishedEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	// cppToWrappers is keyed by the native source pointer, and its value is a Hashtable whose keys
	// are the managed wrappers of that native object, so one native object can notify several
	// managed wrappers. A missing entry gives null, and the event is then dropped without any
	// error.
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	// Enumerates a shallow copy, so a handler that adds or removes a wrapper for this source
	// during dispatch does not invalidate the enumerator, which would make the next step throw
	// InvalidOperationException. A wrapper added during dispatch is not called for this event, and
	// one removed during dispatch still is.
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	// Hashtable key order is unspecified, so wrappers are notified in no guaranteed order. Each
	// one receives the same __in_args instance, so any change one handler makes to it is seen by
	// the handlers called after it.
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMap)key).OnAllLayerLoadingFinished(__in_args);
  }

  /// <summary>
  /// Same dispatch as above. Every key must be an AcMapMap, or the cast throws and the remaining
  /// wrappers are not notified for this event.
  /// </summary>
  static public void OnAcMapMap_FeatureInstanceToBeAdded(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.FeatureInstanceToBeAddedEventArgs __in_args = (Autodesk.Gis.Map.Platform.FeatureInstanceToBeAddedEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMap)key).OnFeatureInstanceToBeAdded(__in_args);
  }

  static public void OnAcMapMap_FeatureInstanceAdded(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.FeatureInstanceAddedEventArgs __in_args = (Autodesk.Gis.Map.Platform.FeatureInstanceAddedEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMap)key).OnFeatureInstanceAdded(__in_args);
  }

  static public void OnAcMapMap_FeatureInstanceToBeModified(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.FeatureInstanceToBeModifiedEventArgs __in_args = (Autodesk.Gis.Map.Platform.FeatureInstanceToBeModifiedEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMap)key).OnFeatureInstanceToBeModified(__in_args);
  }

  static public void OnAcMapMap_FeatureInstanceModified(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.FeatureInstanceModifiedEventArgs __in_args = (Autodesk.Gis.Map.Platform.FeatureInstanceModifiedEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMap)key).OnFeatureInstanceModified(__in_args);
  }

  /// <summary>
  /// The to-be-removed and removed stages are separate native calls. Nothing in this class links
  /// the two or keeps state between them, so each one looks up the wrappers afresh.
  /// </summary>
  static public void OnAcMapMap_FeatureInstanceToBeRemoved(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.FeatureInstanceToBeRemovedEventArgs __in_args = (Autodesk.Gis.Map.Platform.FeatureInstanceToBeRemovedEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMap)key).OnFeatureInstanceToBeRemoved(__in_args);
  }

  static public void OnAcMapMap_FeatureInstanceRemoved(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.FeatureInstanceRemovedEventArgs __in_args = (Autodesk.Gis.Map.Platform.FeatureInstanceRemovedEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMap)key).OnFeatureInstanceRemoved(__in_args);
  }

  /// <summary>
  /// The args type here comes from the Internal namespace, unlike the other AcMapMap events, but
  /// the lookup, clone and dispatch steps are the same.
  /// </summary>
  static public void OnAcMapMap_SchemaEditorOpening(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.Internal.SchemaEditorOpeningEventArgs __in_args = (Autodesk.Gis.Map.Platform.Internal.SchemaEditorOpeningEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMap)key).OnSchemaEditorOpening(__in_args);
  }

  /// <summary>
  /// Keys from here on are AcMapMapManagementService wrappers. MapAdded and MapRemoved both build
  /// AcMapMappingEventArgs, so the two events are told apart only by which wrapper method is
  /// invoked.
  /// </summary>
  static public void OnAcMapMapManagementService_MapAdded(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapMappingEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMapManagementService)key).OnMapAdded(__in_args);
  }

  static public void OnAcMapMapManagementService_MapRemoved(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapMappingEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapMappingEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMapManagementService)key).OnMapRemoved(__in_args);
  }

  /// <summary>
  /// MapToBecomeCurrent, MapBecameCurrent and MapRenamed all build AcMapMapChangeEventArgs. As with
  /// every handler here, an exception thrown by one wrapper's method leaves the wrappers after it
  /// unnotified.
  /// </summary>
  static public void OnAcMapMapManagementService_MapToBecomeCurrent(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapMapChangeEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapMapChangeEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMapManagementService)key).OnMapToBecomeCurrent(__in_args);
  }

  static public void OnAcMapMapManagementService_MapBecameCurrent(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapMapChangeEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapMapChangeEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMapManagementService)key).OnMapBecameCurrent(__in_args);
  }

  static public void OnAcMapMapManagementService_MapRenamed(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapMapChangeEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapMapChangeEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapMapManagementService)key).OnMapRenamed(__in_args);
  }

  /// <summary>
  /// The four print layout handlers share AcMapPrintLayoutElementEventArgs and dispatch to
  /// AcMapPrintLayout wrappers; the to-be and completed stages of add and remove are distinct
  /// callbacks.
  /// </summary>
  static public void OnAcMapPrintLayout_PrintLayoutElementToBeAdded(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapPrintLayoutElementEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapPrintLayoutElementEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapPrintLayout)key).OnPrintLayoutElementToBeAdded(__in_args);
  }

  static public void OnAcMapPrintLayout_PrintLayoutElementToBeRemoved(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapPrintLayoutElementEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapPrintLayoutElementEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapPrintLayout)key).OnPrintLayoutElementToBeRemoved(__in_args);
  }

  static public void OnAcMapPrintLayout_PrintLayoutElementAdded(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapPrintLayoutElementEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapPrintLayoutElementEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapPrintLayout)key).OnPrintLayoutElementAdded(__in_args);
  }

  static public void OnAcMapPrintLayout_PrintLayoutElementRemoved(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapPrintLayoutElementEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapPrintLayoutElementEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapPrintLayout)key).OnPrintLayoutElementRemoved(__in_args);
  }

  /// <summary>
  /// Every resource service handler builds AcMapResourceEventArgs. The to-be, cancelled and
  /// completed stages of add, modify and remove each arrive as a separate native callback and are
  /// dispatched independently.
  /// </summary>
  static public void OnAcMapResourceService_ResourceToBeAdded(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceToBeAdded(__in_args);
  }

  /// <summary>
  /// Because the wrapper set is looked up on every call, a wrapper registered for the source after
  /// the to-be-added event but before this cancellation still receives the cancellation.
  /// </summary>
  static public void OnAcMapResourceService_ResourceAdditionCancelled(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceAdditionCancelled(__in_args);
  }

  static public void OnAcMapResourceService_ResourceAdded(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceAdded(__in_args);
  }

  static public void OnAcMapResourceService_ResourceToBeModified(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceToBeModified(__in_args);
  }

  static public void OnAcMapResourceService_ResourceModificationCancelled(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceModificationCancelled(__in_args);
  }

  static public void OnAcMapResourceService_ResourceModified(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceModified(__in_args);
  }

  static public void OnAcMapResourceService_ResourceToBeRemoved(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceToBeRemoved(__in_args);
  }

  static public void OnAcMapResourceService_ResourceRemovalCancelled(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceRemovalCancelled(__in_args);
  }

  static public void OnAcMapResourceService_ResourceRemoved(IntPtr __evtSrc, IntPtr args) {
	Autodesk.Gis.Map.Platform.AcMapResourceEventArgs __in_args = (Autodesk.Gis.Map.Platform.AcMapResourceEventArgs) createObject(getClassId(args), getNameSpace(args), getClassName(args), args, true);
	Hashtable __wrappers = (Hashtable)cppToWrappers[__evtSrc];
	if (__wrappers == null) return;
	Hashtable __clone_wrappers = (Hashtable)__wrappers.Clone();
	foreach (object key in __clone_wrappers.Keys)
	  ((Autodesk.Gis.Map.Platform.AcMapResourceService)key).OnResourceRemoved(__in_args);
  }

  /// <summary>
  /// Passes each stored callback delegate to its native registration function, one call per event,
  /// grouped by source type. Native code keeps only a function pointer, so each delegate passed
  /// here must stay reachable from managed code for as long as native code may call it.
  /// </summary>
  private static bool RegisterEventCallbacks() {
	SWIGRegisterAcMapEditingService_FeatureToBeDigitized(AcMapEditingService_FeatureToBeDigitized_Delegate_inst);
	SWIGRegisterAcMapEditingService_FeatureDigitized(AcMapEditingService_FeatureDigitized_Delegate_inst);
	SWIGRegisterAcMapEditingService_FeatureDigitizeCanceled(AcMapEditingService_FeatureDigitizeCanceled_Delegate_inst);
	SWIGRegisterAcMapEditingService_FeatureDigitizeUpdated(AcMapEditingService_FeatureDigitizeUpdated_Delegate_inst);
	SWIGRegisterAcMapEditingService_FeatureToBeGripEdited(AcMapEditingService_FeatureToBeGripEdited_Delegate_inst);
	SWIGRegisterAcMapEditingService_GripEditBegin(AcMapEditingService_GripEditBegin_Delegate_inst);
	SWIGRegisterAcMapEditingService_GripEditDrag(AcMapEditingService_GripEditDrag_Delegate_inst);
	SWIGRegisterAcMapEditingService_GripEditEnd(AcMapEditingService_GripEditEnd_Delegate_inst);
	SWIGRegisterAcMapEditingService_CreateCommandInvoked(AcMapEditingService_CreateCommandInvoked_Delegate_inst);
	SWIGRegisterAcMapEditingService_MapAppendContextMenu(AcMapEditingService_MapAppendContextMenu_Delegate_inst);
	SWIGRegisterAcMapEditingService_BulkCommandStarted(AcMapEditingService_BulkCommandStarted_Delegate_inst);
	SWIGRegisterAcMapEditingService_BulkCommandEndedOrCancelled(AcMapEditingService_BulkCommandEndedOrCancelled_Delegate_inst);
	SWIGRegisterAcMapEditingService_BulkFeaturesToBeErased(AcMapEditingService_BulkFeaturesToBeErased_Delegate_inst);
	SWIGRegisterAcMapEditingService_IsEditingCloningSupported(AcMapEditingService_IsEditingCloningSupported_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureToBeInserted(AcMapFeatureService_FeatureToBeInserted_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureInserted(AcMapFeatureService_FeatureInserted_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureInsertCancelled(AcMapFeatureService_FeatureInsertCancelled_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureToBeUpdated(AcMapFeatureService_FeatureToBeUpdated_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureUpdated(AcMapFeatureService_FeatureUpdated_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureUpdateCancelled(AcMapFeatureService_FeatureUpdateCancelled_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureToBeDeleted(AcMapFeatureService_FeatureToBeDeleted_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureDeleted(AcMapFeatureService_FeatureDeleted_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureDeleteCancelled(AcMapFeatureService_FeatureDeleteCancelled_Delegate_inst);
	SWIGRegisterAcMapFeatureService_LongTransactionToBeActivated(AcMapFeatureService_LongTransactionToBeActivated_Delegate_inst);
	SWIGRegisterAcMapFeatureService_LongTransactionActivated(AcMapFeatureService_LongTransactionActivated_Delegate_inst);
	SWIGRegisterAcMapFeatureService_LongTransactionActivateCancelled(AcMapFeatureService_LongTransactionActivateCancelled_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureSourceAdded(AcMapFeatureService_FeatureSourceAdded_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureSourceRemoved(AcMapFeatureService_FeatureSourceRemoved_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureSourceConnected(AcMapFeatureService_FeatureSourceConnected_Delegate_inst);
	SWIGRegisterAcMapFeatureService_FeatureSourceDisconnected(AcMapFeatureService_FeatureSourceDisconnected_Delegate_inst);
	SWIGRegisterAcMapMap_GroupAdded(AcMapMap_GroupAdded_Delegate_inst);
	SWIGRegisterAcMapMap_GroupRemoved(AcMapMap_GroupRemoved_Delegate_inst);
	SWIGRegisterAcMapMap_GroupModified(AcMapMap_GroupModified_Delegate_inst);
	SWIGRegisterAcMapMap_LayerAdded(AcMapMap_LayerAdded_Delegate_inst);
	SWIGRegisterAcMapMap_LayerRemoved(AcMapMap_LayerRemoved_Delegate_inst);
	SWIGRegisterAcMapMap_LayerModified(AcMapMap_LayerModified_Delegate_inst);
	SWIGRegisterAcMapMap_LayerInitialized(AcMapMap_LayerInitialized_Delegate_inst);
	SWIGRegisterAcMapMap_LayerCacheLoadingStarted(AcMapMap_LayerCacheLoadingStarted_Delegate_inst);
	SWIGRegisterAcMapMap_LayerCacheLoadingEnded(AcMapMap_LayerCacheLoadingEnded_Delegate_inst);
	SWIGRegisterAcMapMap_AllLayerLoadingFinished(AcMapMap_AllLayerLoadingFinished_Delegate_inst);
	SWIGRegisterAcMapMap_FeatureInstanceToBeAdded(AcMapMap_FeatureInstanceToBeAdded_Delegate_inst);
	SWIGRegisterAcMapMap_FeatureInstanceAdded(AcMapMap_FeatureInstanceAdded_Delegate_inst);
	SWIGRegisterAcMapMap_FeatureInstanceToBeModified(AcMapMap_FeatureInstanceToBeModified_Delegate_inst);
	SWIGRegisterAcMapMap_FeatureInstanceModified(AcMapMap_FeatureInstanceModified_Delegate_inst);
	SWIGRegisterAcMapMap_FeatureInstanceToBeRemoved(AcMapMap_FeatureInstanceToBeRemoved_Delegate_inst);
	SWIGRegisterAcMapMap_FeatureInstanceRemoved(AcMapMap_FeatureInstanceRemoved_Delegate_inst);
	SWIGRegisterAcMapMap_SchemaEditorOpening(AcMapMap_SchemaEditorOpening_Delegate_inst);
	SWIGRegisterAcMapMapManagementService_MapAdded(AcMapMapManagementService_MapAdded_Delegate_inst);
	SWIGRegisterAcMapMapManagementService_MapRemoved(AcMapMapManagementService_MapRemoved_Delegate_inst);
	SWIGRegisterAcMapMapManagementService_MapToBecomeCurrent(AcMapMapManagementService_MapToBecomeCurrent_Delegate_inst);
	SWIGRegisterAcMapMapManagementService_MapBecameCurrent(AcMapMapManagementService_MapBecameCurrent_Delegate_inst);
	SWIGRegisterAcMapMapManagementService_MapRenamed(AcMapMapManagementService_MapRenamed_Delegate_inst);
	SWIGRegisterAcMapPrintLayout_PrintLayoutElementToBeAdded(AcMapPrintLayout_PrintLayoutElementToBeAdded_Delegate_inst);
	SWIGRegisterAcMapPrintLayout_PrintLayoutElementToBeRemoved(AcMapPrintLayout_PrintLayoutElementToBeRemoved_Delegate_inst);
	SWIGRegisterAcMapPrintLayout_PrintLayoutElementAdded(AcMapPrintLayout_PrintLayoutElementAdded_Delegate_inst);
	SWIGRegisterAcMapPrintLayout_PrintLayoutElementRemoved(AcMapPrintLayout_PrintLayoutElementRemoved_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceToBeAdded(AcMapResourceService_ResourceToBeAdded_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceAdditionCancelled(AcMapResourceService_ResourceAdditionCancelled_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceAdded(AcMapResourceService_ResourceAdded_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceToBeModified(AcMapResourceService_ResourceToBeModified_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceModificationCancelled(AcMapResourceService_ResourceModificationCancelled_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceModified(AcMapResourceService_ResourceModified_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceToBeRemoved(AcMapResourceService_ResourceToBeRemoved_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceRemovalCancelled(AcMapResourceService_ResourceRemovalCancelled_Delegate_inst);
	SWIGRegisterAcMapResourceService_ResourceRemoved(AcMapResourceService_ResourceRemoved_Delegate_inst);
	// Returns true in every case. No registration result is checked, so this value does not tell a
	// caller whether any registration took effect.
	return true;
  }

  /// <summary>
  /// Hooks native exception reporting into managed code through its static constructor, which runs
  /// before the first use of any static member of this class.
  /// </summary>
  private class SWIGExceptionHelper {

    /// <summary>
    /// Native code calls back with the name of the managed exception class to create and the native
    /// pointer of the exception object. Only the pointer reaches the exception's constructor.
    /// </summary>
    public delegate void SWIGCustomExceptionDelegate(string className, IntPtr cptr);

    /// <summary>
    /// Kept in a static field so the delegate handed to native code stays reachable and is not
    /// collected while native code holds its function pointer. Static field initializers run before
    /// the static constructor body, so this field is set when registration uses it.
    /// </summary>
    static SWIGCustomExceptionDelegate customExceptionDelegate = new SWIGCustomExceptionDelegate(ThrowCustomException);

    /// <summary>
    /// Native entry point in AcMapApiStubs to which the static constructor passes the exception
    /// delegate.
    /// </summary>
    [DllImport("AcMapApiStubs", EntryPoint="SWIGRegisterCustomExceptionCallbacks_MapApi")]
    public static extern void SWIGRegisterCustomExceptionCallbacks_MapApi(SWIGCustomExceptionDelegate customExceptionDelegate);

    static void ThrowCustomException(string className, IntPtr cptr) {
		// Stays null if type resolution or construction throws, and in that case nothing is thrown
		// at the end.
		object exception = null;
		try {
			// Constructor arguments for the resolved type are the native pointer and true, so the
			// class needs a public constructor taking (IntPtr, bool). Without one, CreateInstance
			// throws MissingMethodException, which the catch below swallows.
			object[] args = new object[2];
			args[0] = cptr;
			args[1] = true;
			// Type.GetType with a name that is not assembly-qualified searches only the calling
			// assembly and the core library. A class defined in another loaded assembly therefore
			// returns null here and goes to the searches below.
			Type clsType = Type.GetType(className);
			if (clsType == null) {
				Assembly[] assemblies = System.AppDomain.CurrentDomain.GetAssemblies();
				// Limits this first search to assemblies whose simple name is a key in
				// assemblyNameMap. For example, an assembly whose full name is
				// "OSGeo.MapGuide.Geometry, Version=..., Culture=neutral, PublicKeyToken=..."
				// yields Name "OSGeo.MapGuide.Geometry", which is a key, so it is searched. A name
				// that is not a key gives null and the assembly is skipped.
				foreach (Assembly i in assemblies) {
					AssemblyName assemblyName = new AssemblyName(i.FullName);
					// Only whether the value is non-empty matters, and the value is not used to
					// form the type name. GetType(className, false) returns null rather than
					// throwing when the type is absent.
					string classNameOverride = assemblyNameMap[assemblyName.Name] as string;
					if (!string.IsNullOrEmpty(classNameOverride)) {
						clsType = i.GetType(className, false);
						if (clsType != null) {
							break;
						}
					}
				}
				// Then searches every loaded assembly in load order and stops at the first one
				// that defines className.
				foreach (Assembly i in System.AppDomain.CurrentDomain.GetAssemblies()) {
					clsType = i.GetType(className, false);
					if (clsType != null)
						break;
				}
			}
			
			// An unresolved name is still reported, as a plain System.Exception that carries no
			// details of the native exception.
			if (clsType == null)
				exception = new Exception();
			else
				exception = Activator.CreateInstance(clsType, args);
		} catch (Exception) {
		}
		
		// The throw sits outside the try so the catch above cannot swallow it. If reflection or
		// the constructor failed, exception is still null and the callback returns to native code
		// without throwing.
		if (exception != null) {
			throw (Exception)exception;
		}
	}
	
	/// <summary>
	/// Simple assembly names that the first, filtered search looks in when a class name does not
	/// resolve directly. Each entry maps a name to itself.
	/// </summary>
	protected static Hashtable assemblyNameMap;
	
	/// <summary>
	/// Hands customExceptionDelegate to native code and then fills assemblyNameMap with the four
	/// assembly names used by the filtered search in ThrowCustomException.
	/// </summary>
	static SWIGExceptionHelper() {
		SWIGRegisterCustomExceptionCallbacks_MapApi(customExceptionDelegate);
		assemblyNameMap = new System.Collections.Hashtable();
		assemblyNameMap["OSGeo.MapGuide.Foundation"] = "OSGeo.MapGuide.Foundation";
		assemblyNameMap["OSGeo.MapGuide.Geometry"] = "OSGeo.MapGuide.Geometry";
		assemblyNameMap["OSGeo.MapGuide.PlatformBase"] = "OSGeo.MapGuide.PlatformBase";
		assemblyNameMap["Autodesk.Map.Platform.Core"] = "Autodesk.Map.Platform.Core";
	}
  }
}
}
