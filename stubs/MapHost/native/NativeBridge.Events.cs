// Stand-in for the map add-on's native engine: its events. Autodesk.Gis.Map.Platform registers one
// callback per event (AcMapApiEvents' CSharp_Register<Class>_<Event>); the engine raises an event
// with the handle of its source (the object whose wrappers listen) and of the event's arguments.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using CadHost.Native;

namespace MapHost
{
    public static partial class NativeBridge
    {
        // Mono answers the wrappers' own delegate for a pointer it made from one, so each is called as a delegate of (source, arguments).
        private static readonly Dictionary<string, Delegate> callbacks = new Dictionary<string, Delegate>();

        /// <summary>
        /// A later registration under the same name replaces the earlier callback, so each event
        /// name holds only one callback. The pointer is turned into a Sig_V_PP delegate once, at
        /// registration, rather than on each raise.
        /// </summary>
        private static void Keep(string name, IntPtr callback)
        {
            lock (callbacks)
                callbacks[name] = Marshal.GetDelegateForFunctionPointer(callback, typeof(Sig_V_PP));
        }

        [NativeEntry("CSharp_RegisterAcMapEditingService_BulkCommandEndedOrCancelled")] private static void RegisterAcMapEditingService_BulkCommandEndedOrCancelled(IntPtr callback) { Keep("AcMapEditingService_BulkCommandEndedOrCancelled", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_BulkCommandStarted")] private static void RegisterAcMapEditingService_BulkCommandStarted(IntPtr callback) { Keep("AcMapEditingService_BulkCommandStarted", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_BulkFeaturesToBeErased")] private static void RegisterAcMapEditingService_BulkFeaturesToBeErased(IntPtr callback) { Keep("AcMapEditingService_BulkFeaturesToBeErased", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_CreateCommandInvoked")] private static void RegisterAcMapEditingService_CreateCommandInvoked(IntPtr callback) { Keep("AcMapEditingService_CreateCommandInvoked", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_FeatureDigitizeCanceled")] private static void RegisterAcMapEditingService_FeatureDigitizeCanceled(IntPtr callback) { Keep("AcMapEditingService_FeatureDigitizeCanceled", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_FeatureDigitizeUpdated")] private static void RegisterAcMapEditingService_FeatureDigitizeUpdated(IntPtr callback) { Keep("AcMapEditingService_FeatureDigitizeUpdated", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_FeatureDigitized")] private static void RegisterAcMapEditingService_FeatureDigitized(IntPtr callback) { Keep("AcMapEditingService_FeatureDigitized", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_FeatureToBeDigitized")] private static void RegisterAcMapEditingService_FeatureToBeDigitized(IntPtr callback) { Keep("AcMapEditingService_FeatureToBeDigitized", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_FeatureToBeGripEdited")] private static void RegisterAcMapEditingService_FeatureToBeGripEdited(IntPtr callback) { Keep("AcMapEditingService_FeatureToBeGripEdited", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_GripEditBegin")] private static void RegisterAcMapEditingService_GripEditBegin(IntPtr callback) { Keep("AcMapEditingService_GripEditBegin", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_GripEditDrag")] private static void RegisterAcMapEditingService_GripEditDrag(IntPtr callback) { Keep("AcMapEditingService_GripEditDrag", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_GripEditEnd")] private static void RegisterAcMapEditingService_GripEditEnd(IntPtr callback) { Keep("AcMapEditingService_GripEditEnd", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_IsEditingCloningSupported")] private static void RegisterAcMapEditingService_IsEditingCloningSupported(IntPtr callback) { Keep("AcMapEditingService_IsEditingCloningSupported", callback); }
        [NativeEntry("CSharp_RegisterAcMapEditingService_MapAppendContextMenu")] private static void RegisterAcMapEditingService_MapAppendContextMenu(IntPtr callback) { Keep("AcMapEditingService_MapAppendContextMenu", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureDeleteCancelled")] private static void RegisterAcMapFeatureService_FeatureDeleteCancelled(IntPtr callback) { Keep("AcMapFeatureService_FeatureDeleteCancelled", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureDeleted")] private static void RegisterAcMapFeatureService_FeatureDeleted(IntPtr callback) { Keep("AcMapFeatureService_FeatureDeleted", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureInsertCancelled")] private static void RegisterAcMapFeatureService_FeatureInsertCancelled(IntPtr callback) { Keep("AcMapFeatureService_FeatureInsertCancelled", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureInserted")] private static void RegisterAcMapFeatureService_FeatureInserted(IntPtr callback) { Keep("AcMapFeatureService_FeatureInserted", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureSourceAdded")] private static void RegisterAcMapFeatureService_FeatureSourceAdded(IntPtr callback) { Keep("AcMapFeatureService_FeatureSourceAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureSourceConnected")] private static void RegisterAcMapFeatureService_FeatureSourceConnected(IntPtr callback) { Keep("AcMapFeatureService_FeatureSourceConnected", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureSourceDisconnected")] private static void RegisterAcMapFeatureService_FeatureSourceDisconnected(IntPtr callback) { Keep("AcMapFeatureService_FeatureSourceDisconnected", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureSourceRemoved")] private static void RegisterAcMapFeatureService_FeatureSourceRemoved(IntPtr callback) { Keep("AcMapFeatureService_FeatureSourceRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureToBeDeleted")] private static void RegisterAcMapFeatureService_FeatureToBeDeleted(IntPtr callback) { Keep("AcMapFeatureService_FeatureToBeDeleted", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureToBeInserted")] private static void RegisterAcMapFeatureService_FeatureToBeInserted(IntPtr callback) { Keep("AcMapFeatureService_FeatureToBeInserted", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureToBeUpdated")] private static void RegisterAcMapFeatureService_FeatureToBeUpdated(IntPtr callback) { Keep("AcMapFeatureService_FeatureToBeUpdated", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureUpdateCancelled")] private static void RegisterAcMapFeatureService_FeatureUpdateCancelled(IntPtr callback) { Keep("AcMapFeatureService_FeatureUpdateCancelled", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_FeatureUpdated")] private static void RegisterAcMapFeatureService_FeatureUpdated(IntPtr callback) { Keep("AcMapFeatureService_FeatureUpdated", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_LongTransactionActivateCancelled")] private static void RegisterAcMapFeatureService_LongTransactionActivateCancelled(IntPtr callback) { Keep("AcMapFeatureService_LongTransactionActivateCancelled", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_LongTransactionActivated")] private static void RegisterAcMapFeatureService_LongTransactionActivated(IntPtr callback) { Keep("AcMapFeatureService_LongTransactionActivated", callback); }
        [NativeEntry("CSharp_RegisterAcMapFeatureService_LongTransactionToBeActivated")] private static void RegisterAcMapFeatureService_LongTransactionToBeActivated(IntPtr callback) { Keep("AcMapFeatureService_LongTransactionToBeActivated", callback); }
        [NativeEntry("CSharp_RegisterAcMapMapManagementService_MapAdded")] private static void RegisterAcMapMapManagementService_MapAdded(IntPtr callback) { Keep("AcMapMapManagementService_MapAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapMapManagementService_MapBecameCurrent")] private static void RegisterAcMapMapManagementService_MapBecameCurrent(IntPtr callback) { Keep("AcMapMapManagementService_MapBecameCurrent", callback); }
        [NativeEntry("CSharp_RegisterAcMapMapManagementService_MapRemoved")] private static void RegisterAcMapMapManagementService_MapRemoved(IntPtr callback) { Keep("AcMapMapManagementService_MapRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapMapManagementService_MapRenamed")] private static void RegisterAcMapMapManagementService_MapRenamed(IntPtr callback) { Keep("AcMapMapManagementService_MapRenamed", callback); }
        [NativeEntry("CSharp_RegisterAcMapMapManagementService_MapToBecomeCurrent")] private static void RegisterAcMapMapManagementService_MapToBecomeCurrent(IntPtr callback) { Keep("AcMapMapManagementService_MapToBecomeCurrent", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_AllLayerLoadingFinished")] private static void RegisterAcMapMap_AllLayerLoadingFinished(IntPtr callback) { Keep("AcMapMap_AllLayerLoadingFinished", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_FeatureInstanceAdded")] private static void RegisterAcMapMap_FeatureInstanceAdded(IntPtr callback) { Keep("AcMapMap_FeatureInstanceAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_FeatureInstanceModified")] private static void RegisterAcMapMap_FeatureInstanceModified(IntPtr callback) { Keep("AcMapMap_FeatureInstanceModified", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_FeatureInstanceRemoved")] private static void RegisterAcMapMap_FeatureInstanceRemoved(IntPtr callback) { Keep("AcMapMap_FeatureInstanceRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_FeatureInstanceToBeAdded")] private static void RegisterAcMapMap_FeatureInstanceToBeAdded(IntPtr callback) { Keep("AcMapMap_FeatureInstanceToBeAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_FeatureInstanceToBeModified")] private static void RegisterAcMapMap_FeatureInstanceToBeModified(IntPtr callback) { Keep("AcMapMap_FeatureInstanceToBeModified", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_FeatureInstanceToBeRemoved")] private static void RegisterAcMapMap_FeatureInstanceToBeRemoved(IntPtr callback) { Keep("AcMapMap_FeatureInstanceToBeRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_GroupAdded")] private static void RegisterAcMapMap_GroupAdded(IntPtr callback) { Keep("AcMapMap_GroupAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_GroupModified")] private static void RegisterAcMapMap_GroupModified(IntPtr callback) { Keep("AcMapMap_GroupModified", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_GroupRemoved")] private static void RegisterAcMapMap_GroupRemoved(IntPtr callback) { Keep("AcMapMap_GroupRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_LayerAdded")] private static void RegisterAcMapMap_LayerAdded(IntPtr callback) { Keep("AcMapMap_LayerAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_LayerCacheLoadingEnded")] private static void RegisterAcMapMap_LayerCacheLoadingEnded(IntPtr callback) { Keep("AcMapMap_LayerCacheLoadingEnded", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_LayerCacheLoadingStarted")] private static void RegisterAcMapMap_LayerCacheLoadingStarted(IntPtr callback) { Keep("AcMapMap_LayerCacheLoadingStarted", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_LayerInitialized")] private static void RegisterAcMapMap_LayerInitialized(IntPtr callback) { Keep("AcMapMap_LayerInitialized", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_LayerModified")] private static void RegisterAcMapMap_LayerModified(IntPtr callback) { Keep("AcMapMap_LayerModified", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_LayerRemoved")] private static void RegisterAcMapMap_LayerRemoved(IntPtr callback) { Keep("AcMapMap_LayerRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapMap_SchemaEditorOpening")] private static void RegisterAcMapMap_SchemaEditorOpening(IntPtr callback) { Keep("AcMapMap_SchemaEditorOpening", callback); }
        [NativeEntry("CSharp_RegisterAcMapPrintLayout_PrintLayoutElementAdded")] private static void RegisterAcMapPrintLayout_PrintLayoutElementAdded(IntPtr callback) { Keep("AcMapPrintLayout_PrintLayoutElementAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapPrintLayout_PrintLayoutElementRemoved")] private static void RegisterAcMapPrintLayout_PrintLayoutElementRemoved(IntPtr callback) { Keep("AcMapPrintLayout_PrintLayoutElementRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapPrintLayout_PrintLayoutElementToBeAdded")] private static void RegisterAcMapPrintLayout_PrintLayoutElementToBeAdded(IntPtr callback) { Keep("AcMapPrintLayout_PrintLayoutElementToBeAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapPrintLayout_PrintLayoutElementToBeRemoved")] private static void RegisterAcMapPrintLayout_PrintLayoutElementToBeRemoved(IntPtr callback) { Keep("AcMapPrintLayout_PrintLayoutElementToBeRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceAdded")] private static void RegisterAcMapResourceService_ResourceAdded(IntPtr callback) { Keep("AcMapResourceService_ResourceAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceAdditionCancelled")] private static void RegisterAcMapResourceService_ResourceAdditionCancelled(IntPtr callback) { Keep("AcMapResourceService_ResourceAdditionCancelled", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceModificationCancelled")] private static void RegisterAcMapResourceService_ResourceModificationCancelled(IntPtr callback) { Keep("AcMapResourceService_ResourceModificationCancelled", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceModified")] private static void RegisterAcMapResourceService_ResourceModified(IntPtr callback) { Keep("AcMapResourceService_ResourceModified", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceRemovalCancelled")] private static void RegisterAcMapResourceService_ResourceRemovalCancelled(IntPtr callback) { Keep("AcMapResourceService_ResourceRemovalCancelled", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceRemoved")] private static void RegisterAcMapResourceService_ResourceRemoved(IntPtr callback) { Keep("AcMapResourceService_ResourceRemoved", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceToBeAdded")] private static void RegisterAcMapResourceService_ResourceToBeAdded(IntPtr callback) { Keep("AcMapResourceService_ResourceToBeAdded", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceToBeModified")] private static void RegisterAcMapResourceService_ResourceToBeModified(IntPtr callback) { Keep("AcMapResourceService_ResourceToBeModified", callback); }
        [NativeEntry("CSharp_RegisterAcMapResourceService_ResourceToBeRemoved")] private static void RegisterAcMapResourceService_ResourceToBeRemoved(IntPtr callback) { Keep("AcMapResourceService_ResourceToBeRemoved", callback); }

        /// <summary>Raises an engine event ("AcMapMap_LayerAdded") on the source's listeners, with arguments
        /// of the given wrapper type.</summary>
        internal static void Raise(string name, object source, object arguments, string argumentsType)
        {
            Delegate callback;
            // An event whose callback was never registered is dropped without error. The lock
            // covers only the lookup, not the call, so a callback that runs long does not hold up
            // registration on other threads.
            lock (callbacks)
                if (!callbacks.TryGetValue(name, out callback)) return;
            try
            {
                // The source and the arguments go in as two handles, matching the two-pointer
                // signature the callback was given at registration.
                callback.DynamicInvoke(Handle(source), Handle(arguments, Platform + argumentsType));
            }
            catch (System.Reflection.TargetInvocationException e)
            {
                // DynamicInvoke wraps any exception the callback throws in
                // TargetInvocationException. Rethrowing the inner exception through
                // ExceptionDispatchInfo hands the caller of Raise the callback's own exception
                // with its original stack trace.
                System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.InnerException).Throw();
            }
        }
    }
}
