using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.AutoCAD.Utilities.PointCloud;

namespace Autodesk.Gis.Map.PointCloud
{
    /// <summary>Gives an index file a coordinate system (its EPSG code), in place.</summary>
    public class CoorSysAssigner : PointCloudJob
    {
        public ErrCode Assign(string indexFile, ushort epsgCode, bool background)
        {
            return Start(() =>
            {
                List<PointRecord> points = PointFile.Read(indexFile);
                PointFile.WriteIndex(indexFile, epsgCode, points);
            });
        }
    }

    /// <summary>
    /// Writes an index file in another coordinate system. The engine's transformations are not
    /// here: a file with no coordinate system, or one already in the target, is written with the
    /// target code; any other answers CoordSysReprojectFail.
    /// </summary>
    public class CoorSysReprojector : PointCloudJob
    {
        public ErrCode Reproject(string source, string output, ushort epsgCode, bool background)
        {
            ushort from = PointFile.Epsg(source);
            if (from != 0 && from != epsgCode && File.Exists(source))
                return Start(() => { throw new NotSupportedException(); });
            return Start(() => PointFile.WriteIndex(output, epsgCode, PointFile.Read(source)));
        }
    }

    /// <summary>Rewrites a text point file (any of blanks, tabs, commas, semicolons between values) as x y z intensity class lines.</summary>
    public class XYZFileFormatter : PointCloudJob
    {
        public ErrCode Format(string source, string output, bool background)
        {
            return Start(() =>
            {
                List<PointRecord> points = PointFile.Read(source);
                using (var w = new StreamWriter(output))
                    foreach (PointRecord p in points) w.WriteLine(p.Save());
            });
        }
    }
}
