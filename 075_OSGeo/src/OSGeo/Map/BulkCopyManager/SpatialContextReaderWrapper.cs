// The map server's spatial contexts of a feature source as the feature data library's reader, which
// the bulk copy engine takes: a context named by the feature source's coordinate system override gets
// the override's coordinate system; a context without one (a map layer's) gets the map's.
using System;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.MapGuide;

namespace OSGeo.Map.BulkCopyManager
{
    public class SpatialContextReaderWrapper : ISpatialContextReader
    {
        private readonly MgSpatialContextReader reader;
        private readonly CoordinateSystemOverride coordinateSystemOverride;
        private readonly string mapSrs;
        private bool first = true;
        private bool active;

        public SpatialContextReaderWrapper(MgSpatialContextReader reader, CoordinateSystemOverride coordinateSystemOverride)
            : this(reader, coordinateSystemOverride, null)
        {
        }

        public SpatialContextReaderWrapper(MgSpatialContextReader reader, CoordinateSystemOverride coordinateSystemOverride, string mapSrs)
        {
            this.reader = reader;
            this.coordinateSystemOverride = coordinateSystemOverride;
            this.mapSrs = mapSrs;
        }

        private bool Overridden
        {
            get
            {
                return coordinateSystemOverride != null && !string.IsNullOrEmpty(coordinateSystemOverride.CoordinateSystem)
                    && coordinateSystemOverride.Name == reader.GetName();
            }
        }

        public bool ReadNext()
        {
            active = first;
            first = false;
            return reader.ReadNext();
        }

        public string GetName() { return reader.GetName(); }
        public string GetDescription() { return string.Empty; }

        public string GetCoordinateSystem()
        {
            return Overridden ? coordinateSystemOverride.CoordinateSystem : reader.GetCoordinateSystem();
        }

        public string GetCoordinateSystemWkt()
        {
            if (Overridden)
            {
                try
                {
                    return new MgCoordinateSystemFactory().ConvertCoordinateSystemCodeToWkt(coordinateSystemOverride.CoordinateSystem);
                }
                catch (MgException)
                {
                    return coordinateSystemOverride.CoordinateSystem;
                }
            }
            string wkt = reader.GetCoordinateSystemWkt();
            return string.IsNullOrEmpty(wkt) && mapSrs != null ? mapSrs : wkt ?? string.Empty;
        }

        public SpatialContextExtentType GetExtentType() { return SpatialContextExtentType.SpatialContextExtentType_Dynamic; }
        public byte[] GetExtent() { return null; }
        public double GetXYTolerance() { return 0.0001; }
        public double GetZTolerance() { return 0.0001; }
        public bool IsActive() { return active; }
        public void Close() { reader.Close(); }
        public void Dispose() { reader.Close(); }
    }
}
