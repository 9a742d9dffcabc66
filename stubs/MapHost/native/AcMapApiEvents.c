/* Stand-in for the native module AcMapApiEvents: a typed forwarder per entry point the jobs reach,
   each calling the managed implementation that MapHost.dll registers (see forwarders.h). Generated from
   the C# DllImport declarations. */
#define HOST_ASSEMBLY "MapHost.dll"
#define HOST_NAMESPACE "MapHost"
#include "forwarders.h"

#define ENTRIES(RETURNING, VOID) \
  VOID(void, CSharp_RegisterAcMapEditingService_BulkCommandEndedOrCancelled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_BulkCommandStarted, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_BulkFeaturesToBeErased, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_CreateCommandInvoked, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_FeatureDigitizeCanceled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_FeatureDigitizeUpdated, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_FeatureDigitized, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_FeatureToBeDigitized, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_FeatureToBeGripEdited, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_GripEditBegin, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_GripEditDrag, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_GripEditEnd, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_IsEditingCloningSupported, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapEditingService_MapAppendContextMenu, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureDeleteCancelled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureDeleted, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureInsertCancelled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureInserted, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureSourceAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureSourceConnected, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureSourceDisconnected, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureSourceRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureToBeDeleted, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureToBeInserted, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureToBeUpdated, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureUpdateCancelled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_FeatureUpdated, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_LongTransactionActivateCancelled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_LongTransactionActivated, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapFeatureService_LongTransactionToBeActivated, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMapManagementService_MapAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMapManagementService_MapBecameCurrent, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMapManagementService_MapRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMapManagementService_MapRenamed, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMapManagementService_MapToBecomeCurrent, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_AllLayerLoadingFinished, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_FeatureInstanceAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_FeatureInstanceModified, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_FeatureInstanceRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_FeatureInstanceToBeAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_FeatureInstanceToBeModified, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_FeatureInstanceToBeRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_GroupAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_GroupModified, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_GroupRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_LayerAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_LayerCacheLoadingEnded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_LayerCacheLoadingStarted, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_LayerInitialized, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_LayerModified, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_LayerRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapMap_SchemaEditorOpening, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapPrintLayout_PrintLayoutElementAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapPrintLayout_PrintLayoutElementRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapPrintLayout_PrintLayoutElementToBeAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapPrintLayout_PrintLayoutElementToBeRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceAdditionCancelled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceModificationCancelled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceModified, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceRemovalCancelled, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceRemoved, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceToBeAdded, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceToBeModified, (void* a0), (a0)) \
  VOID(void, CSharp_RegisterAcMapResourceService_ResourceToBeRemoved, (void* a0), (a0))

FORWARDERS(ENTRIES)
