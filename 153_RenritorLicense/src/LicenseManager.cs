/*
 * Keeps one lazily created license object per feature, reached through a single shared manager
 * instance. The first request for a feature creates its license under a lock, caches it and
 * subscribes to its events. The dispose notification removes the entry from the cache. The quit,
 * serial-number and product-info notifications are re-raised unchanged to the manager's own
 * subscribers, with the license as sender. Dispose only empties the cache and does not dispose the
 * licenses themselves.
 */
using System;
using System.Collections.Generic;

namespace Renritor.License
{

    public sealed class LicenseManager:IDisposable
    {
        #region Private Fields

        /// <summary>
        /// Cache keyed by feature. Entries are added in GetTBLicense, removed by BackHandler and
        /// emptied by Cleanup or Dispose.
        /// </summary>
        private Dictionary<FeatureName, TBLicense> licenses;
        /// <summary>
        /// Fixed pair of features exposed through AdLMLicenses; nothing in this class creates
        /// licenses for them on its own.
        /// </summary>
        private FeatureName[] aLicenses;
        private static LicenseManager instance;

        /// <summary>
        /// Guards the check-then-add in GetTBLicense, so concurrent callers asking for the same
        /// feature get one object and Add never meets a duplicate key.
        /// </summary>
        private object lockObject;

        #endregion

        #region Public Events

        /// <summary>
        /// Raised whenever any cached license raises the event of the same name; the sender is that
        /// license, not the manager.
        /// </summary>
        public event EventHandler AppQuitHandler;
        public event EventHandler SNUpdateHandler;
        public event EventHandler ProductInfoUpdateHandler;

        #endregion

        #region Constructor

        private LicenseManager()
        {
            licenses = new Dictionary<FeatureName, TBLicense>();
            aLicenses = new FeatureName[] { FeatureName.Client, FeatureName.Web, };
            
            lockObject = new object();
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// singleton pattern to create the sole instance of this class.
        /// </summary>
        public static LicenseManager Instance()
        {
            // Created on the first call; every later call returns that same object.
            if (instance == null)
            {
                instance = new LicenseManager();
            }

            return instance;
        }

        /// <summary>
        /// Does no work and always reports success.
        /// </summary>
        public static bool Initialize()
        {
            return true;
        }

        /// <summary>
        ///  Clear all loaded licenses
        /// </summary>
        private void Cleanup()
        {
            // Drops the cached references only; the licenses stay alive and keep their handlers
            // bound to this manager.
            licenses.Clear();
        }


        /// <summary>
        /// Get the specified license object. If it doesn't exist, create and borrow one. 
        /// </summary>
        public TBLicense GetTBLicense(FeatureName featureName)
        {

            TBLicense license = null;

            try
            {
                // The early return below still runs the finally block, so the lock is released on
                // every path out of this method.
                System.Threading.Monitor.Enter(lockObject);
                if (licenses.ContainsKey(featureName))
                {
                    return licenses[featureName];
                }

                // A null result means no native license could be obtained. Nothing is cached and
                // null is returned, so a later call tries creation again.
                license = TBLicense.Create(featureName);
                if (null != license)
                {
                    licenses.Add(featureName, license);

                    // When the license signals disposal its entry is removed, so the next request
                    // for that feature builds a fresh object.
                    license.DisposeHandler += new EventHandler(this.BackHandler);

                    license.AppQuitHandler += new EventHandler(AppQuit);
                    license.SNUpdateHandler += new EventHandler(SNUpdate);
                    license.ProductInfoUpdateHandler += new EventHandler(ProductInfoUpdate);
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(lockObject);
            }

            return license;
        }

        /// <summary>
        /// Get all the loaded licenses
        /// </summary>
        public Dictionary<FeatureName, TBLicense> TBLicenses
        {
            // Returns the live dictionary, not a copy, so callers see later additions and
            // removals.
            get { return licenses; }
        }

        /// <summary>
        /// Get all the license which is tried to loaded.
        /// </summary>
        public FeatureName[] AdLMLicenses
        {
            get { return aLicenses; }
        }

        #endregion

        #region Private Methods

        private void BackHandler(object sender, EventArgs e)
        {
            // A null sender casts to null and is skipped by the check below.
            TBLicense license = (TBLicense)sender;
            if (null != license && licenses.ContainsKey(license.AdLMLicenseName))
            {
                // AdLMLicenseName returns the feature the license was created for, which is the
                // key GetTBLicense stored it under.
                licenses.Remove(license.AdLMLicenseName);
            }
        }

        private void AppQuit(object sender, EventArgs e)
        {
            if (AppQuitHandler != null)
            {
                AppQuitHandler(sender, e);
            }
        }

        private void SNUpdate(object sender, EventArgs e)
        {
            if (SNUpdateHandler != null)
            {
                SNUpdateHandler(sender, e);
            }
        }
        private void ProductInfoUpdate(object sender, EventArgs e)
        {
            if (ProductInfoUpdateHandler != null)
            {
                ProductInfoUpdateHandler(sender, e);
            }
        }

        /// <summary> 
        /// Dispose pattern
        /// </summary>
        private void Dispose(bool disposing)
        {
            // Release all objects created by users
            if (disposing)
            {   
                // Licenses are only forgotten here, not disposed.
                licenses.Clear();
            }
        }

        public void Dispose()
        {
            Dispose (true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }

}
