namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    /// <summary>
    /// In FDO, a provider is a driver(FDO provider) installed in GeoSpatial Manager.
    /// </summary>
    public abstract class Provider : Item {
        #region Member fields
        private string driver;
        #endregion

        /// <summary>
        /// DriverString is the value passed to IGWSFeatureSource.Create when a service under this
        /// provider connects.
        /// </summary>
        protected Provider(Item parent, string name, string desc, string driver)
            : base(parent, name, desc, true) {
            this.driver = driver;
        }

        #region Public properties
        public string DriverString {
            get {
                return driver;
            }
            set { 
                driver = value;
            }
        }

        #endregion
    }
}
