using System;

namespace Autodesk.Spatial.Studio.Fdo
{
    /// <summary>
    /// This class contains all the information that is used to store the information related to the
    /// spatial contexts described within the configuraiton file.  This is referenced in the calcualtion
    /// of the empty data store.
    /// </summary>
    public class SpatialContextConfiguration
    {
        string name;
        string description;
        string coordinateSystem;
        string coordinateSystemWkt;
        Envelope envelope;
        /// <summary>
        /// Both tolerances default to 0.0 and are not validated, so a negative value would be
        /// accepted unchanged.
        /// </summary>
        Double xyTolerance;
        Double zTolerance;
        bool isStaticExtentType;

        /// <summary>
        /// Constructor
        /// </summary>
        public SpatialContextConfiguration()
        {
            coordinateSystemWkt = null;
            coordinateSystem = null;
            description = null;
            name = null;
            // Envelope has no setter; callers change the bounds on this instance in place.
            envelope = new Envelope();
            // New contexts default to a static extent type.
            isStaticExtentType = true;
            zTolerance = 0.0;
            xyTolerance = 0.0;
        }

        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        public string Description
        {
            get { return description; }
            set { description = value; }
        }
        public string CoordinateSystem
        {
            get { return coordinateSystem; }
            set { coordinateSystem = value; }
        }
        public string CoordinateSystemWkt
        {
            get { return coordinateSystemWkt; }
            set { coordinateSystemWkt = value; }
        }
        public Envelope Envelope
        {
            get { return envelope; }
        }
        public Double XYTolerance
        {
            get { return xyTolerance; }
            set { xyTolerance = value; }
        }
        public Double ZTolerance
        {
            get { return zTolerance; }
            set { zTolerance = value; }
        }
        public bool IsStaticExtentType
        {
            get { return isStaticExtentType; }
            set { isStaticExtentType = value; }
        }

    }
}
