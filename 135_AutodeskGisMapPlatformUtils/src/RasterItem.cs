namespace Autodesk.Gis.Map.Platform.Utils
{
    /// <summary>
    /// Raster item class.
    /// This class needs to inherit from object.
    /// </summary>
    public class RasterItem
    {
        #region Fields
            /// <summary>
            /// Every field stays null until set, because the default constructor assigns nothing.
            /// </summary>
            private string nameField;
            private string featureClassNameField;
            private string descriptionField;
            private string spatialContextAssociationField;
        #endregion

        #region Constructors

        /// <summary>
        /// Instantiate a new RasterItem class.
        /// Empty default constructor for xml serialization.
        /// </summary>
        public RasterItem()
        { }

        /// <summary>
        /// Instantiate a new RasterItem class. 
        /// </summary>
        /// <param name="name">The item name.</param>
        public RasterItem(string name)
        {
            // Only the name is set here; feature class name and spatial context stay null, so
            // IsValid is false until both are assigned.
            Name = name;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Property accessor for Name member.
        /// </summary>
        public string Name
        {
            get { return nameField; }
            set { nameField = value; }
        }

        /// <summary>
        /// Property accessor for FeatureClassName member.
        /// </summary>
        public string FeatureClassName
        {
            get { return featureClassNameField; }
            set { featureClassNameField = value; }
        }

        /// <summary>
        /// Property accessor for Description member.
        /// </summary>
        public string Description
        {
            get { return descriptionField; }
            set { descriptionField = value; }
        }

        /// <summary>
        /// Property accessor for SpatialContextAssociation member.
        /// </summary>
        public string SpatialContextAssociation
        {
            get { return spatialContextAssociationField; }
            set { spatialContextAssociationField = value; }
        }

        /// <summary>
        /// Proeprty accessor
        /// This function is to verify the values of name, spatialcontext,
        /// and featureClassName fields are not empty.
        /// </summary>
        public bool IsValid
        {
            get
            {
                // All three of name, spatial context and feature class name must be non-empty;
                // description is not checked and may be null.
                return !string.IsNullOrEmpty(nameField)
                    && !string.IsNullOrEmpty(SpatialContextAssociation)
                    && !string.IsNullOrEmpty(featureClassNameField);
            }
        }

        #endregion
    }
}
