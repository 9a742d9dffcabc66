using System.IO;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.MapGuide;
namespace Autodesk.Gis.Map.Platform.Utils
{
    /// <summary>
    /// SpatialContextInfo is a wrapper for data read from SpatialContextReader after executing SQL Command Execution
    /// SpatialContext 
    /// </summary>
    public class SpatialContextInfo
    {
        private string nameField;
        private string descriptionField;
        private string coordinateSystemField;
        private string coordinateSystemWktField;
        private int extentTypeField;
        private MgEnvelope extentField;
        private double xyToleranceField;
        private double zToleranceField;
        private bool isActiveField;

        //default ctor 
        public SpatialContextInfo()
        {
            // Name and CoordinateSystem go through their setters; the other fields are set
            // directly, with the same effect.
            Name = "Default";
            CoordinateSystem = "Default";
            coordinateSystemWktField = "";
            descriptionField = "System generated default FDO Spatial Context";
            extentTypeField = (int)OSGeo.FDO.Commands.SpatialContext.SpatialContextExtentType.SpatialContextExtentType_Static;
            // Both tolerances default to 0.001 in coordinate-system units.
            xyToleranceField = 1e-3;
            zToleranceField = 1e-3;     
            isActiveField = false;
            // The default static extent is a square from -10,000,000 to 10,000,000 on both axes.
            extentField = new MgEnvelope(-1e7, -1e7, 1e7, 1e7);
        }

        /// <summary>
        /// initialize SpatialContextInfo with coordinate system wkt;
        /// other properties are (re)set to default value if the coordinate system wkt's info is partial info;
        /// extent field is copied from the coordinate system's bounds
        /// </summary>
        /// <param name="coordinateSystemWkt">coordinate system wkt</param>
        public SpatialContextInfo(string coordinateSystemWkt) : this()
        {
            MgCoordinateSystemFactory coordinateSystemFactory = new MgCoordinateSystemFactory();
            // The WKT is parsed first, so an unparseable string fails here before any field is
            // overwritten.
            MgCoordinateSystem coordinateSystem = coordinateSystemFactory.Create(coordinateSystemWkt);
            coordinateSystemWktField = coordinateSystemWkt;
            descriptionField = coordinateSystem.Description;
            // The CS code serves as both the spatial context name and the coordinate system name.
            nameField = coordinateSystem.CsCode;
            coordinateSystemField = nameField;

            // Empty values fall back to the same defaults as the parameterless constructor, which
            // this constructor overwrote just above.
            if (string.IsNullOrEmpty(nameField))
                nameField = "Default";

            if (string.IsNullOrEmpty(coordinateSystemField))
                coordinateSystemField = "Default";
            
            if (string.IsNullOrEmpty(descriptionField))
                descriptionField = "System generated default FDO Spatial Context";

            double xMin = 0;
            double yMin = 0;
            double xMax = 0;
            double yMax = 0;
            xMin = coordinateSystem.MinX;
            yMin = coordinateSystem.MinY;
            xMax = coordinateSystem.MaxX;
            yMax = coordinateSystem.MaxY;
            // Replaces the ±1e7 default with the coordinate system's own bounds.
            SetExtent(xMin, yMin, xMax, yMax);
        }

        public SpatialContextInfo(MgSpatialContextReader reader)
            : this()
        {
            nameField = reader.Name;
            descriptionField = reader.Description;
            coordinateSystemField = reader.CoordinateSystem;
            coordinateSystemWktField = reader.CoordinateSystemWkt;
            ExtentType = reader.ExtentType;
            MgByteReader agfReader = reader.Extent;
            // Extent is null, not the default envelope, when the reader gives no extent bytes.
            Extent = null;
            if (null != agfReader)
            {
                MgAgfReaderWriter agfRW = new MgAgfReaderWriter();
                MgGeometry geomEnv = agfRW.Read(agfReader);
                Extent = geomEnv.Envelope();
            }
        }

        /// <summary>
        /// Extent bytes are parsed as FGF; as in the MgSpatialContextReader overload, Extent is
        /// null when the reader gives no extent bytes.
        /// </summary>
        public SpatialContextInfo(ISpatialContextReader reader) : this()
        {
            nameField = reader.GetName();
            descriptionField = reader.GetDescription();
            coordinateSystemField = reader.GetCoordinateSystem();
            coordinateSystemWktField = reader.GetCoordinateSystemWkt();
            ExtentType = (int)reader.GetExtentType();
            byte[] extentBytes = reader.GetExtent();
            Extent = null;
            if (null != extentBytes && extentBytes.Length > 0)
            {
                OSGeo.FDO.Geometry.FgfGeometryFactory gf = new OSGeo.FDO.Geometry.FgfGeometryFactory();
                OSGeo.FDO.Geometry.IGeometry geom = gf.CreateGeometryFromFgf(extentBytes);
                if (null != geom)
                {
                    OSGeo.FDO.Geometry.IEnvelope env = geom.Envelope;
                    Extent = new MgEnvelope(env.MinX, env.MinY, env.MaxX, env.MaxY);
                }
            }
        }

        /// <summary>
        /// name of the spatial context
        /// </summary>
        public string Name
        {
            get { return nameField; }
            set { nameField = value; }
        }

        /// <summary>
        /// description of the spatial context
        /// </summary>
        public string Description
        {
            get { return descriptionField; }
            set { descriptionField = value; }
        }

        /// <summary>
        /// coordinate system wkt's parameter coordsys.
        /// </summary>
        public string CoordinateSystem
        {
            get { return coordinateSystemField; }
            set { coordinateSystemField = value; }
        }

        /// <summary>
        /// this should really not be exposed but returned by SpatialContextReader SqlCmd
        /// </summary>
        public string CoordinateSystemWkt
        {
            get { return coordinateSystemWktField; }
            set { coordinateSystemWktField = value; }
        }

        /// <summary>
        /// 0 - dynamic, 1 - static
        /// </summary>
        public int ExtentType
        {
            get { return extentTypeField; }
            set { extentTypeField = value; }
        }

        /// <summary>
        /// spatial context extent
        /// </summary>
        public MgEnvelope Extent
        {
            get { return extentField; }
            set { extentField = value; }
        }
        
        /// <summary>
        /// Always builds a new envelope instead of changing the current one, so an envelope a
        /// caller got from Extent earlier stays as it was.
        /// </summary>
        public void SetExtent(double xMin, double yMin, double xMax, double yMax)
        {
            extentField = new MgEnvelope(xMin, yMin, xMax, yMax);
        }

        /// <summary>
        /// XY tolerance
        /// </summary>
        public double XYTolerance
        {
            get { return xyToleranceField; }
            set { xyToleranceField = value; }
        }

        /// <summary>
        /// Z tolerance
        /// </summary>
        public double ZTolerance
        {
            get { return zToleranceField; }
            set { zToleranceField = value; }
        }

        /// <summary>
        /// if the spatial context is active
        /// </summary>
        public bool IsActive
        {
            get { return isActiveField; }
            set { isActiveField = value; }
        }
    }
}
