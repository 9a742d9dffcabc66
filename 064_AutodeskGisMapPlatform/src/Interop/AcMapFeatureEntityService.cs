/*
 * Bridges AutoCAD selection sets, object ids and sub-entity picks to native map feature
 * selections. Each public static method turns its AutoCAD input into a plain integer or a
 * collection, then calls a matching internal static method that forwards to MapApiPINVOKE.
 * Selection sets cross the boundary as a two-pointer AdsName struct on the stack: Marshaler fills
 * it, its address is passed as a long, and FreeAdsNameInternal runs after the native call. The
 * instance members only hold and release the native service pointer.
 */
using System;
using Autodesk.AutoCAD.EditorInput;
using OSGeo.MapGuide;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.Gis.Map.Platform.Interop {

	public class AcMapFeatureEntityService : MgService {
    private IntPtr swigCPtr;

    public AcMapFeatureEntityService(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapFeatureEntityServiceToMgService(cPtr), cMemoryOwn) {
      swigCPtr = cPtr;
    }

    protected AcMapFeatureEntityService() : this(IntPtr.Zero, false) {
    }

    ~AcMapFeatureEntityService() {
      Dispose();
    }

    public override void Dispose() {
      // The native delete runs only for an owned, non-zero pointer, and the flag is cleared first
      // so a repeated Dispose does nothing.
      if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
        swigCMemOwn = false;
        MapApiPINVOKE.delete_AcMapFeatureEntityService(swigCPtr);
      }
      swigCPtr = IntPtr.Zero;
      GC.SuppressFinalize(this);
      base.Dispose();
    }

    public static IntPtr getCPtr(AcMapFeatureEntityService obj) {
      return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
    }
    
    /// <summary>
    /// selSet is the address of an AdsName struct passed as a 64-bit integer, not a value copied
    /// from it.
    /// </summary>
    internal static void AddFeaturesToSelectionSetInternal(long selSet, MgSelectionBase pSelection) {
			MapApiPINVOKE.AcMapFeatureEntityService_AddFeaturesToSelectionSetInternal(selSet, MgSelectionBase.getCPtr(pSelection));
		}

		internal static int GetEntityTypeInternal(long entityId) {
			int ret = MapApiPINVOKE.AcMapFeatureEntityService_GetEntityTypeInternal(entityId);
			return ret;
		}

		internal static AcMapLayer GetLayerInternal(long entityId) {
			IntPtr cPtr = MapApiPINVOKE.AcMapFeatureEntityService_GetLayerInternal(entityId);
			AcMapLayer ret = (cPtr == IntPtr.Zero) ? null : (AcMapLayer)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
			return ret;
		}

		internal static MgSelectionBase GetFeaturesForFeatureEntitiesInternal(MgPropertyCollection pEntityIds) {
			IntPtr cPtr = MapApiPINVOKE.AcMapFeatureEntityService_GetFeaturesForFeatureEntitiesInternal(MgPropertyCollection.getCPtr(pEntityIds));
			MgSelectionBase ret = (cPtr == IntPtr.Zero) ? null : (MgSelectionBase)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
			return ret;
		}

		internal static MgSelectionBase GetFeaturesForSubObjectsInternal(long bulkEntityId, MgIntCollection pCacheIds) {
			IntPtr cPtr = MapApiPINVOKE.AcMapFeatureEntityService_GetFeaturesForSubObjectsInternal(bulkEntityId, MgIntCollection.getCPtr(pCacheIds));
			MgSelectionBase ret = (cPtr == IntPtr.Zero) ? null : (MgSelectionBase)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
			return ret;
		}

		internal static void HighlightFeaturesInternal(MgSelectionBase pSelection) {
			MapApiPINVOKE.AcMapFeatureEntityService_HighlightFeaturesInternal(MgSelectionBase.getCPtr(pSelection));
		}

		internal static void UnhighlightFeaturesInternal(MgSelectionBase pSelection) {
			MapApiPINVOKE.AcMapFeatureEntityService_UnhighlightFeaturesInternal(MgSelectionBase.getCPtr(pSelection));
		}

		internal static void GetSelectionInternal(MgSelectionBase pSelection, long ss) {
			MapApiPINVOKE.AcMapFeatureEntityService_GetSelectionInternal(MgSelectionBase.getCPtr(pSelection), ss);
		}

		internal static void GetFilteredSelectionInternal(MgSelectionBase pSelection, long ss, MgFeatureQueryOptions options) {
			MapApiPINVOKE.AcMapFeatureEntityService_GetFilteredSelectionInternal(MgSelectionBase.getCPtr(pSelection), ss, MgFeatureQueryOptions.getCPtr(options));
		}

		/// <summary>
		/// Releases a name built by Marshaler; each public method that builds an AdsName calls this
		/// once, after its native call.
		/// </summary>
		internal static void FreeAdsNameInternal(long selSet) {
			MapApiPINVOKE.AcMapFeatureEntityService_FreeAdsNameInternal(selSet);
		}

		internal static long GetBulkEntityIdInternal(AcMapLayer pLayer){
			return MapApiPINVOKE.AcMapFeatureEntityService_GetBulkEntityIdInternal(AcMapLayer.getCPtr(pLayer));
		}

    /// <summary>
    /// Layout of the two-pointer name used to identify a selection set; Marshaler and the native
    /// calls fill its fields through a raw pointer rather than setting them here.
    /// </summary>
    internal struct AdsName {
			internal IntPtr part1;
			internal IntPtr part2;
		}

		public static unsafe MgSelectionBase GetSelection(SelectionSet quadatorSel) {
			AcMapSelection selection = new AcMapSelection(AcMapMap.GetCurrentMap());
			// The struct is a local on the stack, so taking its address with & needs no pinning,
			// but p stays valid only while this method runs.
			AdsName name = new AdsName();
			IntPtr p = new IntPtr(&name);
			Marshaler.SelectionSetToAdsName(quadatorSel, p);
			GetSelectionInternal(selection, p.ToInt64());
			// The name is released after the native call has filled selection and before this
			// frame, and the struct with it, goes away.
			FreeAdsNameInternal(p.ToInt64());
			return selection;
		}

		public static unsafe MgSelectionBase GetFilteredSelection(SelectionSet quadatorSel, MgFeatureQueryOptions options) {
			// Same steps as GetSelection; options are passed through unchanged to the native
			// filtered call.
			MgSelectionBase selection = new AcMapSelection(AcMapMap.GetCurrentMap());
			AdsName name = new AdsName();
			IntPtr p = new IntPtr(&name);
			Marshaler.SelectionSetToAdsName(quadatorSel, p);
			GetFilteredSelectionInternal(selection, p.ToInt64(), options);
			FreeAdsNameInternal(p.ToInt64());
			return selection;
		}

		/// <summary>
		/// A null quadatorSel leaves the name zeroed, so the native side builds from an empty name;
		/// otherwise the features are appended to the existing set.
		/// </summary>
		public static unsafe SelectionSet AddFeaturesToSelectionSet(SelectionSet quadatorSel, MgSelectionBase selectionBase) {
			AdsName name = new AdsName();
			IntPtr p = new IntPtr(&name);
			if (quadatorSel != null) {
				Marshaler.SelectionSetToAdsName(quadatorSel, p);
			}
			AddFeaturesToSelectionSetInternal(p.ToInt64(), selectionBase);
			// The set is read back from the same name after the native call has written into it,
			// and only then is the name freed.
			SelectionSet selSet = Marshaler.AdsNameToSelectionSet(p);
			FreeAdsNameInternal(p.ToInt64());
			return selSet;
		}

		public static int GetEntityType(ObjectId entityId)
		{
			// OldIdPtr goes over as a 64-bit integer, so the native side receives the raw
			// object-id pointer value.
			return (GetEntityTypeInternal(entityId.OldIdPtr.ToInt64()));
		}

		public static AcMapLayer GetLayer(ObjectId entityId)
		{
			return (GetLayerInternal(entityId.OldIdPtr.ToInt64()));
		}

		public static MgSelectionBase GetFeatures(ObjectIdCollection entities)
		{
			MgPropertyCollection entIds = new MgPropertyCollection();
			// Each id is stored as an Int64 property named by its position, so three ids become
			// "0", "1" and "2"; an empty collection sends an empty property collection.
			int propIdx = 0;
			foreach (ObjectId objId in entities)
			{
				String propName = (propIdx++).ToString();
				MgInt64Property newProp = new MgInt64Property(propName, objId.OldIdPtr.ToInt64());
				entIds.Add(newProp);
			}

			return GetFeaturesForFeatureEntitiesInternal(entIds);
		}

		public static MgSelectionBase GetFeatures(SelectedSubObject [] subObjects)
		{
			// Only the first sub-object's top object id becomes the bulk entity, and later
			// sub-objects add only their sub-entity index, so every index is looked up against
			// that first entity. With an empty array the id stays Null and its pointer is sent as
			// it is.
			ObjectId bulkEntityId = ObjectId.Null;
			MgIntCollection cacheIds = new MgIntCollection();
			foreach (SelectedSubObject subObject in subObjects)
			{
				FullSubentityPath fullPath = subObject.FullSubentityPath;
				if (bulkEntityId.IsNull)
					bulkEntityId = fullPath.GetObjectIds()[0];
				
				// The index pointer is narrowed to 32 bits; on a 64-bit process a value outside
				// the int range makes ToInt32 throw OverflowException.
				cacheIds.Add(subObject.FullSubentityPath.SubentId.IndexPtr.ToInt32());
			}

			return GetFeaturesForSubObjectsInternal(bulkEntityId.OldIdPtr.ToInt64(), cacheIds);
		}

		public static void HighlightFeatures(MgSelectionBase selection)
		{
			HighlightFeaturesInternal(selection);
		}

		public static void UnhighlightFeatures(MgSelectionBase selection)
		{
			UnhighlightFeaturesInternal(selection);
		}

		public static ObjectId GetBulkEntity(AcMapLayer layer)
		{
			// The native id comes back as a long and is wrapped in an IntPtr to rebuild the
			// ObjectId, the reverse of the OldIdPtr conversion used by the other methods.
			return new ObjectId(new IntPtr(GetBulkEntityIdInternal(layer)));
		}
	}
}
