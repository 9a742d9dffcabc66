/* Stand-in for the native module AcMapApiStubs: a typed forwarder per entry point the jobs reach,
   each calling the managed implementation that MapHost.dll registers (see forwarders.h). Generated from
   the C# DllImport declarations. */
#define HOST_ASSEMBLY "MapHost.dll"
#define HOST_NAMESPACE "MapHost"
#include "forwarders.h"

#define ENTRIES(RETURNING, VOID) \
  RETURNING(void*, CSharp_AcMapDisplayManagementServiceToMgService, (void* a0), (a0)) \
  RETURNING(long long, CSharp_AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_0, (void* a0), (a0)) \
  RETURNING(int, CSharp_AcMapDisplayManagementService_IsEnhancedModeInternal, (void), ()) \
  RETURNING(void*, CSharp_AcMapEventArgsToMgGuardDisposable, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeatureEntityServiceToMgService, (void* a0), (a0)) \
  VOID(void, CSharp_AcMapFeatureEntityService_AddFeaturesToSelectionSetInternal, (long long a0, void* a1), (a0, a1)) \
  VOID(void, CSharp_AcMapFeatureEntityService_FreeAdsNameInternal, (long long a0), (a0)) \
  VOID(void, CSharp_AcMapFeatureEntityService_HighlightFeaturesInternal, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeatureEventArgsToAcMapEventArgs, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeatureEventArgs_GetFeature, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeatureEventArgs_GetResourceIdentifier, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeatureServiceToMgFeatureService, (void* a0), (a0)) \
  RETURNING(long long, CSharp_AcMapFeatureService_GetFdoConnectionInternal, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapFeatureToBeEventArgsToAcMapFeatureEventArgs, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeatureToMgGuardDisposable, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeature_GetClassDefinition, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeature_GetProperties, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLabelInfoCollectionToMgGuardDisposable, (void* a0), (a0)) \
  RETURNING(int, CSharp_AcMapLabelInfoCollection_GetCount, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLabelInfoCollection_GetItem, (void* a0, int a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapLabelInfoToMgGuardDisposable, (void* a0), (a0)) \
  RETURNING(double, CSharp_AcMapLabelInfo_GetRotation, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLabelInfo_GetText, (void* a0), (a0)) \
  RETURNING(double, CSharp_AcMapLabelInfo_GetTextHeight, (void* a0), (a0)) \
  RETURNING(short, CSharp_AcMapLabelInfo_GetTextType, (void* a0), (a0)) \
  RETURNING(double, CSharp_AcMapLabelInfo_GetX, (void* a0), (a0)) \
  RETURNING(double, CSharp_AcMapLabelInfo_GetY, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLayerGroupToMgLayerGroup, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLayerToMgLayerBase, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLayer_Create, (void* a0, void* a1), (a0, a1)) \
  VOID(void, CSharp_AcMapLayer_CreateAnnotativeTextForLabelsInternal, (void* a0, const unsigned short* a1, const unsigned short* a2, const unsigned short* a3, int a4), (a0, a1, a2, a3, a4)) \
  RETURNING(int, CSharp_AcMapLayer_GetEditMode, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLayer_GetExtents, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLayer_GetIdsOfEditSetFeatures, (void* a0), (a0)) \
  RETURNING(int, CSharp_AcMapLayer_HasEditedLabelsInternal, (void* a0), (a0)) \
  VOID(void, CSharp_AcMapLayer_SaveFeatureChanges, (void* a0, void* a1), (a0, a1)) \
  VOID(void, CSharp_AcMapLayer_ZoomToLayer, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMapCollectionToMgGuardDisposable, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMapManagementServiceToMgService, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMapManagementService_GetInstanceInternal, (long long a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMapManagementService_GetMaps, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMapToMgMapBase, (void* a0), (a0)) \
  RETURNING(long long, CSharp_AcMapMap_CreateTextLayerInternal, (void* a0, const unsigned short* a1, const unsigned short* a2), (a0, a1, a2)) \
  RETURNING(void*, CSharp_AcMapMap_GetCurrentMapInternal, (void), ()) \
  RETURNING(void*, CSharp_AcMapMap_GetFeatureLabelFromPointInternal, (int a0, int a1), (a0, a1)) \
  RETURNING(double, CSharp_AcMapMap_GetMetersPerWorldUnitInternal, (long long a0), (a0)) \
  VOID(void, CSharp_AcMapMap_ZoomToExtent, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapMappingEventArgsToAcMapEventArgs, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMappingEventArgs_GetName, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapResourceEventArgsToAcMapEventArgs, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapResourceEventArgs_GetResourceIdentifier, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapResourceServiceToMgResourceService, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapSelectionToMgSelectionBase, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapServiceFactory_GetServiceInternal, (int a0), (a0)) \
  VOID(void, CSharp_delete_AcMapDisplayManagementService, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapFeature, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapFeatureEntityService, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapFeatureEventArgs, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapFeatureService, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapLabelInfo, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapLabelInfoCollection, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapLayer, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapLayerGroup, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapMap, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapMapCollection, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapMapManagementService, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapMappingEventArgs, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapResourceEventArgs, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapResourceService, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapSelection, (void* a0), (a0)) \
  RETURNING(void*, CSharp_new_AcMapLayerGroup, (const unsigned short* a0), (a0)) \
  RETURNING(void*, CSharp_new_AcMapSelection__SWIG_0, (void* a0), (a0)) \
  VOID(void, SWIGRegisterCustomExceptionCallbacks_MapApi, (void* a0), (a0)) \
  RETURNING(int, getClassId, (void* a0), (a0)) \
  RETURNING(void*, getClassName, (void* a0), (a0)) \
  RETURNING(void*, getNameSpace, (void* a0), (a0)) \
  VOID(void, CSharp_AcMapFeatureService_ApplySchema, (void* a0, void* a1, void* a2), (a0, a1, a2)) \
  VOID(void, CSharp_AcMapFeatureService_CreateFeatureSource, (void* a0, void* a1, void* a2), (a0, a1, a2)) \
  RETURNING(void*, CSharp_AcMapFeatureService_DescribeSchema__SWIG_0, (void* a0, void* a1, const unsigned short* a2), (a0, a1, a2)) \
  RETURNING(void*, CSharp_AcMapFeatureService_DescribeSchema__SWIG_1, (void* a0, void* a1, const unsigned short* a2, void* a3), (a0, a1, a2, a3)) \
  RETURNING(void*, CSharp_AcMapFeatureService_GetClassDefinition, (void* a0, void* a1, const unsigned short* a2, const unsigned short* a3), (a0, a1, a2, a3)) \
  RETURNING(void*, CSharp_AcMapFeatureService_GetClasses, (void* a0, void* a1, const unsigned short* a2), (a0, a1, a2)) \
  RETURNING(void*, CSharp_AcMapFeatureService_GetSchemas, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapFeatureService_GetSpatialContexts, (void* a0, void* a1, int a2), (a0, a1, a2)) \
  RETURNING(void*, CSharp_AcMapFeatureService_SelectFeatures__SWIG_0, (void* a0, void* a1, const unsigned short* a2, void* a3), (a0, a1, a2, a3)) \
  RETURNING(int, CSharp_AcMapFeatureService_TestConnection__SWIG_1, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapFeatureService_UpdateFeatures__SWIG_0, (void* a0, void* a1, void* a2, int a3), (a0, a1, a2, a3)) \
  RETURNING(void*, CSharp_AcMapFeatureService_UpdateFeatures__SWIG_1, (void* a0, void* a1, void* a2, void* a3), (a0, a1, a2, a3)) \
  RETURNING(void*, CSharp_AcMapFeatureService_XmlToSchema, (void* a0, const unsigned short* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapLayerGroup_GetName, (void* a0), (a0)) \
  VOID(void, CSharp_AcMapLayer_ForceRefresh__SWIG_0, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLayer_GetClassDefinition, (void* a0), (a0)) \
  RETURNING(int, CSharp_AcMapLayer_IsVisible, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapLayer_SelectFeatures, (void* a0, void* a1), (a0, a1)) \
  VOID(void, CSharp_AcMapLayer_SetName, (void* a0, const unsigned short* a1), (a0, a1)) \
  VOID(void, CSharp_AcMapLayer_SetVisible, (void* a0, int a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapLayer_UpdateFeatures, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapMap_GetLayerGroups, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMap_GetLayers, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMap_GetMapDefinition, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMap_GetMapSRS, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMap_GetName, (void* a0), (a0)) \
  RETURNING(double, CSharp_AcMapMap_GetViewScale, (void* a0), (a0)) \
  VOID(void, CSharp_AcMapResourceService_CopyResource, (void* a0, void* a1, void* a2, int a3), (a0, a1, a2, a3)) \
  VOID(void, CSharp_AcMapResourceService_DeleteResource, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapResourceService_EnumerateReferences, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapResourceService_EnumerateResourceData, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapResourceService_GetResourceData, (void* a0, void* a1, const unsigned short* a2), (a0, a1, a2)) \
  VOID(void, CSharp_AcMapResourceService_MoveResource, (void* a0, void* a1, void* a2, int a3), (a0, a1, a2, a3)) \
  RETURNING(int, CSharp_AcMapResourceService_ResourceExists, (void* a0, void* a1), (a0, a1)) \
  VOID(void, CSharp_AcMapResourceService_SetResource, (void* a0, void* a1, void* a2, void* a3), (a0, a1, a2, a3)) \
  VOID(void, CSharp_AcMapResourceService_SetResourceData, (void* a0, void* a1, const unsigned short* a2, const unsigned short* a3, void* a4), (a0, a1, a2, a3, a4)) \
  VOID(void, CSharp_delete_AcMapAsyncLayerLoadingTask, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapEditingService, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapFeatureAcquisitionOptions, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapFeatureTransaction, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapIdentityCollection, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapLayerOrientationProperties, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapMapViewport, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapPrintLayout, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapPrintLayoutService, (void* a0), (a0)) \
  VOID(void, CSharp_delete_AcMapSqlDataReader, (void* a0), (a0)) \
  VOID(void, CSharp_delete_MgAsyncTask, (void* a0), (a0)) \
  RETURNING(long long, CSharp_AcMapDisplayManagementService_GetDMMapFromMapInternal, (void* a0), (a0)) \
  RETURNING(int, CSharp_AcMapMapCollection_GetCount, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMapCollection_GetItem__SWIG_0, (void* a0, int a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapMapCollection_GetItem__SWIG_1, (void* a0, const unsigned short* a1), (a0, a1)) \
  RETURNING(int, CSharp_AcMapMapCollection_Contains__SWIG_0, (void* a0, const unsigned short* a1), (a0, a1)) \
  VOID(void, CSharp_AcMapMapCollection_Add, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapMapManagementService_CreateNewMap, (void* a0, const unsigned short* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapMappingEventArgs_GetMap, (void* a0), (a0)) \
  VOID(void, CSharp_AcMapMapManagementService_SetCurrentMap, (void* a0, void* a1), (a0, a1)) \
  RETURNING(void*, CSharp_AcMapMapViewportToMgMapViewportBase, (void* a0), (a0)) \
  RETURNING(void*, CSharp_MgMapViewportBaseToMgPrintLayoutElementBase, (void* a0), (a0)) \
  RETURNING(void*, CSharp_MgPrintLayoutElementBaseToMgNamedSerializable, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapPrintLayoutServiceToMgPrintLayoutServiceBase, (void* a0), (a0)) \
  RETURNING(void*, CSharp_MgPrintLayoutServiceBaseToMgService, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapMapViewport_CreateResourceDefinitionXmlInternal__SWIG_1, (long long a0, void* a1, void* a2, int a3), (a0, a1, a2, a3)) \
  RETURNING(void*, CSharp_AcMapPrintLayoutService_GetInstance, (void), ()) \
  RETURNING(void*, CSharp_AcMapPrintLayoutService_CreateMapViewportFromQuadatorViewportInternal, (void* a0, long long a1, void* a2, void* a3, void* a4), (a0, a1, a2, a3, a4)) \
  RETURNING(long long, CSharp_AcMapFeatureEntityService_GetBulkEntityIdInternal, (void* a0), (a0)) \
  RETURNING(void*, CSharp_AcMapFeatureEntityService_GetLayerInternal, (long long a0), (a0))

FORWARDERS(ENTRIES)
