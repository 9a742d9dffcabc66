using System;
using System.Text;
using System.IO;

namespace Autodesk.Gis.Map.Platform.Utils
{
    /// <summary>
    /// RasterFile class
    /// RasterFile class contain properties of the raster file, such as
    /// name, feture class name, description, location, insert point value and
    /// spatial context association.
    /// This class needs to inherit from RasterItem.
    /// </summary>
    public class RasterFileItem : RasterItem
    {
        #region Fields
        private string locationField;
        // if HasPosition is true, use following insert point, resolution and rotate value,
        // otherwise, use values which in the raster file and the world file.
        private double xInsertPointField;
        private double yInsertPointField;
        private double xResolutionField;
        private double yResolutionField;
        private double xRotationField;
        private double yRotationField;
        private bool hasPositionField;
        #endregion

        #region Constructors

        /// <summary>
        /// Instantiate a new RasterFileItem class.
        /// Empty default constructor for xml serialization.
        /// </summary>
        public RasterFileItem()
        {
            // Location defaults to empty rather than null, and HasPosition stays false until
            // SetPosition is called.
            locationField = "";
            hasPositionField = false;
            // default value
            xInsertPointField = 0.0;
            // This line assigns the X insertion point a second time; the Y insertion point only
            // gets its default value of 0.0 from the field initializer.
            xInsertPointField = 0.0;
            // A resolution of 1.0 and no rotation are the neutral values; they are only written
            // out once HasPosition is true.
            xResolutionField = 1.0;
            yResolutionField = 1.0;
            xRotationField = 0.0;
            yRotationField = 0.0;

        }

        /// <summary>
        /// Instantiate a new RasterFileItem class. 
        /// </summary>
        /// <param name="name">The item name.</param>
        public RasterFileItem(string name) : this()
        {
            // init the member value by name parameter
            Name = name;

            // init feature class name
            StringBuilder sb = new StringBuilder(Path.GetFileNameWithoutExtension(name));
            // Colons and dots in the file name become underscores, so "C:\maps\a.b.tif" gives the
            // class name "a_b".
            sb.Replace(':', '_');
            sb.Replace('.', '_');
            FeatureClassName = sb.ToString();

            // The directory part becomes the raster location; for a bare file name with no
            // directory this is an empty string.
            Location = Path.GetDirectoryName(name);
            
        }

        #endregion

        #region Properties

        /// <summary>
        /// Property accessor for raster file location member.
        /// </summary>
        public string Location
        {
            get { return locationField; }
            set { locationField = value; }
        }

        /// <summary>
        /// Property accessor for xInsertionPoint member.
        /// </summary>
        public double XInsertionPoint
        {
            get { return xInsertPointField; }
        }

        /// <summary>
        /// Property accessor for yInsertionPoint member.
        /// </summary>
        public double YInsertionPoint
        {
            get { return yInsertPointField; }
        }

        /// <summary>
        /// Property accessor for xResolution member.
        /// </summary>
        public double XResolution
        {
            get { return xResolutionField; }
        }

        /// <summary>
        /// Property accessor for yResolution member.
        /// </summary>
        public double YResolution
        {
            get { return yResolutionField; }
        }

        /// <summary>
        /// Property accessor for xRotation member.
        /// </summary>
        public double XRotation
        {
            get { return xRotationField; }
        }

        /// <summary>
        /// Property accessor for yRotation member.
        /// </summary>
        public double YRotation
        {
            get { return yRotationField; }
        }

        /// <summary>
        /// Property accessor for hasPosition member. 
        /// </summary>
        public bool HasPosition
        {
            get { return hasPositionField; }
        }

        #endregion

        #region methods

        /// <summary>
        /// Set valid insert point, resolution value, rotation value
        /// </summary>
        public void SetPosition(double xInsertionPoint,
            double yInsertionPoint, double xResolution, double yResolution,
            double xRotation, double yRotation)
        {
            // Once this flag is set, these values override the placement read from the raster file
            // and its world file; nothing in this class clears it again.
            hasPositionField = true;

            xInsertPointField = xInsertionPoint;
            yInsertPointField = yInsertionPoint;
            
            xResolutionField = xResolution;
            yResolutionField = yResolution;

            xRotationField = xRotation; 
            yRotationField = yRotation;
        }
        #endregion
    }
}
