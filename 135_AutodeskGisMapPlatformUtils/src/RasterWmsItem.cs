using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Platform.Utils
{
    /// <summary>
    /// Raster item class.
    /// This class needs to inherit from RasterItem.
    /// </summary>
    public class RasterWmsItem : RasterItem
    {
        #region Fields
        private string wmsStyleField;
        private string imageFormatField;
        private bool transparentField;
        /// <summary>
        /// A null background color means no background color is written to the layer override.
        /// </summary>
        private MgColor backgroundColorField;
        #endregion

        #region Constructors

        /// <summary>
        /// Instantiate a new RasterItem class.
        /// Empty default constructor for xml serialization.
        /// </summary>
        public RasterWmsItem()
        {
            // PNG with transparency is the default only for the parameterless constructor; the
            // named constructor calls the base constructor instead, so it leaves the format null
            // and transparency false.
            imageFormatField = "image/png";
            transparentField = true;
        }

        /// <summary>
        /// Instantiate a new RasterItem class.
        /// </summary>
        /// <param name="name">The item name.</param>
        public RasterWmsItem(string name)
            : base(name)
        {}

        #endregion

        #region Properties

        /// <summary>
        /// Property accessor for WmsStyle member.
        /// </summary>
        public string WmsStyle
        {
            get { return wmsStyleField; }
            set { wmsStyleField = value; }
        }

        /// <summary>
        /// Property accessor for ImageFormat member.
        /// </summary>
        public string ImageFormat
        {
            get { return imageFormatField; }
            set { imageFormatField = value; }
        }

        /// <summary>
        /// Property accessor for Transparent member.
        /// </summary>
        public bool Transparent
        {
            get { return transparentField; }
            set { transparentField = value; }
        }

        /// <summary>
        /// Property accessor for BackgroundColor member.
        /// </summary>
        public MgColor BackgroundColor
        {
            get { return backgroundColorField; }
            set { backgroundColorField = value; }
        }
        #endregion

    }
}
