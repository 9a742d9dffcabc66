/*
 * Wraps a native license handle for one feature in a managed object and reports its lifecycle
 * through internal events. Outside the class hierarchy, instances come only from Create, which
 * returns null when LicenseUtilities gives back no handle. Disposal calls ReleaseLicense and, on
 * the explicit path, raises DisposeHandler so an owner such as LicenseManager can drop its
 * reference. Also defines LicenseException, a serializable exception derived from
 * RenritorException.
 */
using Renritor.Genuine;
using Renritor.Exception;
using System;
using System.Data.OleDb;

namespace Renritor.License
{
    /// <summary>
    /// The protected (info, context) constructor is what the serialization runtime calls when
    /// rebuilding this exception.
    /// </summary>
    [Serializable] 
    public class LicenseException: RenritorException
    {
        protected LicenseException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }

        public LicenseException(string message, System.Exception innerException) :
            base(message, innerException)
        {
        }

        public LicenseException(string message) :
            base(message)
        {
        }
    }

    /// <summary> 
    /// This class is the proxy for the corresponding underlying dlm license class.
    /// </summary>     
    public partial class TBLicense : IDisposable
    {
        protected object lockObject ;
        /// <summary>
        /// Identity of the license: Equals compares only this value, and the manager's cache uses
        /// it as the key.
        /// </summary>
        protected FeatureName featureName;
        /// <summary>
        /// Non-null for every instance, because Create only calls the constructor after checking
        /// the handle.
        /// </summary>
        protected unsafe NativeLicenseHandle* adlmLicense;

        protected System.Runtime.InteropServices.GCHandle gchSetAppQuit, gchSetSerialNumber, 
            gchSetProductInfo;

        internal event System.EventHandler LicenseBorrowed;
        internal event System.EventHandler LicenseReturned;
        internal event System.EventHandler DisposeHandler ;
        internal event System.EventHandler AppQuitHandler ;
        internal event System.EventHandler SNUpdateHandler;
        internal event System.EventHandler ProductInfoUpdateHandler;

        /// <summary>
        /// SetCallbacks runs last, after the feature, handle and lock have been stored.
        /// </summary>
        protected unsafe TBLicense(FeatureName featureName, NativeLicenseHandle* feature)
        {
            this.featureName = featureName;
            this.adlmLicense = feature;
            this.lockObject = new object();
            this.SetCallbacks();
        }

		
		/// <summary>
		/// Equal means the same exact runtime type and the same feature, regardless of the native
		/// handle. For example, two objects from separate Create(FeatureName.Web) calls compare
		/// equal, while a subclass instance never equals a base instance.
		/// </summary>
		public override bool Equals(Object o)
        {
            if (o == null)
            {
                return false;
            }

            if (this.GetType() != o.GetType())
            {
                return false;
            }

            TBLicense license = (TBLicense)o;
            if (this.featureName == license.featureName)
            {
                return true;
            }

            return false;

        }
        /// <summary> 
        /// Create a specified license object.
		/// </summary>
		/// <param name="featureName">The license's name.</param>
        /// <returns>If it succeeds, a licese object returns, otherwise null.</returns>
        public static unsafe TBLicense Create(FeatureName featureName)
        {
            NativeLicenseHandle* feature = LicenseUtilities.Create(featureName);
            if (feature != null)
            {
                return new TBLicense(featureName, feature);
            }
            return null;
        }
        /// <summary> 
		/// Get the product name 
		/// </summary>
        public unsafe string ProductName
        {
            get
            {
                // The returned pointer is read as a null-terminated UTF-16 string; a zero pointer
                // makes PtrToStringUni return null.
                System.IntPtr pName = new System.IntPtr(Module1.pj(adlmLicense));
                return System.Runtime.InteropServices.Marshal.PtrToStringUni(pName);
            }
        }

        /// <summary> 
        /// Get the AdLM license's name
        /// </summary>
        public FeatureName AdLMLicenseName
        {
            get { return featureName; }
        }

        /// <summary> 
        /// Cleanup
        /// </summary>
        private void Cleanup()
        {
            // The license is released before subscribers are told, so handlers never see it still
            // holding the native license.
            this.ReleaseLicense();
            if (DisposeHandler != null)
            {
                DisposeHandler(this, System.EventArgs.Empty);
            }
        }

        #region Protected Methods

        protected void OnLicenseBorrowed()
        {
            if (LicenseBorrowed != null)
            {
                LicenseBorrowed(this, System.EventArgs.Empty);
            }
        }


        protected void OnLicenseReturned()
        {
            if (LicenseReturned != null)
            {
                LicenseReturned(this, System.EventArgs.Empty);
            }
        }


        protected void OnDispose()
        {
            if (DisposeHandler != null)
            {
                DisposeHandler(this, System.EventArgs.Empty);
            }
        }
        /// <summary> 
        /// Dispose the object
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            // The explicit path also notifies subscribers. The finalizer path (false) only
            // releases the native license and raises no event, since other managed objects may
            // already be finalized.
            if (disposing)
            {
                this.ReleaseLicense();
                // Notify event handlers
                if (DisposeHandler != null) // will be the case during shutdown
                {
                    // LicenseManager subscribes here and removes this license from its cache.
                    DisposeHandler(this, System.EventArgs.Empty);
                }
            }
            else
            {
                this.ReleaseLicense();
            }
        }
		#endregion

        public void Dispose()
        {
            Dispose (true);
            // Called after the release and notification, so the GC will not later finalize this
            // object and release it again.
            GC.SuppressFinalize(this);
        }
    }
}
