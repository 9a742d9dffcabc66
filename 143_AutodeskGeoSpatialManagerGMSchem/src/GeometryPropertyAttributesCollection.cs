/*
 * Carries the geometry-specific attributes edited in a property grid: allowed geometry types,
 * elevation and measure flags, and the spatial context name. Geometry types are edited through
 * GeometryTypesEditor, and the spatial context through a list-based converter. Clone produces a
 * separate instance whose geometry mask is held in a new CompositeGeometryType, so changing one
 * copy's mask object does not affect the other.
 */
using System;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.ComponentModel;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class GeometryPropertyAttributesCollection : PropertyAttributesCollection, ICloneable
    {
        /// <summary>
        /// Property names as text keys, matching the public properties below.
        /// </summary>
        public static string PROP_GEOMTYPE = "GeometryTypes";
        public static string PROP_HASELEV = "HasElevation";
        public static string PROP_HASMEASURE = "HasMeasure";
        public static string PROP_SPATIALCONTEXT = "SpatialContext";

        /// <summary>
        /// Starts from the provider-dependent default mask, read when the instance is constructed.
        /// </summary>
        private CompositeGeometryType geometryTypes = new CompositeGeometryType();
        private string spatialContext = "";
        private bool hasElevation = false;
        private int preGeoTypes = 0;
        private bool hasMeasure = false;

        public GeometryPropertyAttributesCollection()
        {
        }

        // Clone method
        public virtual object Clone()
        {
            GeometryPropertyAttributesCollection clone = new GeometryPropertyAttributesCollection();
            cloneData(clone);
            return clone;
        }

        /// <summary>
        /// Copies every field onto an instance that already exists, so a derived class's Clone can
        /// call it before copying its own fields.
        /// </summary>
        protected void cloneData(GeometryPropertyAttributesCollection clone)
        {
            if (GeometryTypes != null)
                clone.GeometryTypes = new CompositeGeometryType(GeometryTypes.Types);
            clone.PreGeometryTypes = this.PreGeometryTypes;
            clone.HasMeasure = this.HasMeasure;
            clone.HasElevation = this.HasElevation;
            clone.SpatialContext = this.SpatialContext;
        }

        [Editor(typeof(GeometryTypesEditor), typeof(UITypeEditor))]
        public CompositeGeometryType GeometryTypes
        {
            get
                {
                    return geometryTypes;
                }
            set
            {
                // A null assignment is ignored, and a non-null one is copied by its mask, so the
                // stored object is never the one the caller passed in.
                if (value != null)
                {
                    geometryTypes = new CompositeGeometryType(value.Types);
                }
            }
        }

        /// <summary>
        /// A second integer mask kept alongside GeometryTypes; it is hidden from the property grid
        /// and copied by cloneData, and nothing in this class updates it.
        /// </summary>
        [Browsable(false)]
        public int PreGeometryTypes
        {
            get { return preGeoTypes; }
            set { preGeoTypes = value; }
        }

        #region Properties for filters

        [TypeConverter(typeof(BooleanTypeConverter))]
        public bool HasElevation
        {
            get { return hasElevation; }
            set
            {
                hasElevation = value;
            }
        }

        [TypeConverter(typeof(BooleanTypeConverter))]
        public bool HasMeasure
        {
            get { return hasMeasure; }
            set
            {
                hasMeasure = value;

            }
        }


        [TypeConverter(typeof(SpatialContextTypeConverter))]
        public string SpatialContext
        {
            get { return spatialContext; }
            set
            {
                spatialContext = value;
            }
        }

        #endregion
    }
}
