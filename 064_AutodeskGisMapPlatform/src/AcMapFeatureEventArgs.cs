/*
 * Wraps a native feature event-argument object in a managed class. Each instance keeps a raw
 * pointer, hands an upcast pointer to the AcMapEventArgs base, and forwards every query through
 * MapApiPINVOKE. The getters rebuild returned objects through createObject from the native class
 * id, namespace and name. Dispose frees the native object only when this wrapper owns it, then
 * clears the pointer and chains to the base.
 */
using System;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Platform {

	public class AcMapFeatureEventArgs : AcMapEventArgs {
		/// <summary>
		/// Pointer used for every native call in this class; Dispose sets it to zero, so any later
		/// call passes a zero pointer.
		/// </summary>
		private IntPtr swigCPtr;

		public AcMapFeatureEventArgs(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapFeatureEventArgsToAcMapEventArgs(cPtr), cMemoryOwn) {
			swigCPtr = cPtr;
		}

		protected AcMapFeatureEventArgs() : this(IntPtr.Zero, false) {
		}

		~AcMapFeatureEventArgs() {
			Dispose();
		}

        public override void Dispose() {
		    // The ownership flag is cleared before the delete, so a repeated Dispose cannot delete
		    // the native object twice.
		    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
			    swigCMemOwn = false;
			    MapApiPINVOKE.delete_AcMapFeatureEventArgs(swigCPtr);
		    }
		    swigCPtr = IntPtr.Zero;
		    GC.SuppressFinalize(this);
		    base.Dispose();
        }

		public static IntPtr getCPtr(AcMapFeatureEventArgs obj) {
			return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
		}

		public AcMapFeatureEventArgs(OSGeo.MapGuide.MgResourceIdentifier resource, AcMapFeature feature, bool isUndoing) : this(MapApiPINVOKE.new_AcMapFeatureEventArgs(OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), Autodesk.Gis.Map.Platform.AcMapFeature.getCPtr(feature), isUndoing), true) {
		}

		public MgResourceIdentifier GetResourceIdentifier() {
			IntPtr cPtr = MapApiPINVOKE.AcMapFeatureEventArgs_GetResourceIdentifier(swigCPtr);
			// A zero pointer from native code yields null instead of a wrapper.
			MgResourceIdentifier ret = (cPtr == IntPtr.Zero) ? null : (MgResourceIdentifier)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
			return ret;
		}

		public AcMapFeature GetFeature() {
			IntPtr cPtr = MapApiPINVOKE.AcMapFeatureEventArgs_GetFeature(swigCPtr);
			AcMapFeature ret = (cPtr == IntPtr.Zero) ? null : (AcMapFeature)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
			return ret;
		}

		public bool IsUndoing() {
			bool ret = MapApiPINVOKE.AcMapFeatureEventArgs_IsUndoing(swigCPtr);
			return ret;
		}

		public override int GetClassId() {
			int ret = MapApiPINVOKE.AcMapFeatureEventArgs_GetClassId(swigCPtr);
			return ret;
		}
	}
}
