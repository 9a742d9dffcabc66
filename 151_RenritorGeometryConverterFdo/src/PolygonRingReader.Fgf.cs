/*
 * Converts geometry both ways between FGF bytes and Renritor points, line strings and single-ring
 * polygons. Reading copies the bytes out of a record, lets the FDO factory parse them and walks
 * the positions. Writing builds the FGF in memory through Write: the type, then the
 * dimensionality, then each converter's body. It then copies the bytes into unmanaged memory
 * behind a new record. The _dimensionality setting decides through HasZ whether Z is written, both
 * in the header and in every position, so the two always agree.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using OSGeo.FDO.Common;
using OSGeo.FDO.Geometry;
using Renritor.Graphic;

namespace Renritor.GeometryConverter.Fdo
{
    /// <summary>
    /// The native geometry record the converter hands out and takes back as a pointer: the geometry's
    /// FGF bytes in unmanaged memory.
    /// </summary>
    unsafe struct rp
    {
        /// <summary>
        /// Byte count of the buffer Fgf points to.
        /// </summary>
        public int Length;
        public byte* Fgf;
    }

    /// <summary>
    /// The halves of the reader that were native code: FGF to Renritor geometry, and Renritor geometry to
    /// a native geometry record. FGF here has straight segments only: arc points are written as vertices
    /// and read back as straight points.
    /// </summary>
    partial class PolygonRingReader
    {
        public unsafe Renritor.Graphic.Geometry ConvertRenritorGeometry(rp* geometry)
        {
            if (geometry == null)
            {
                throw new ArgumentNullException("geometry");
            }
            // Copies the bytes into a managed array for the factory. The record and its buffer are
            // not freed here and stay the caller's.
            byte[] fgf = new byte[geometry->Length];
            Marshal.Copy(new IntPtr(geometry->Fgf), fgf, 0, fgf.Length);
            return ConvertRenritorGeometry(fgf);
        }

        public Renritor.Graphic.Geometry ConvertRenritorGeometry(byte[] fgf)
        {
            using (FgfGeometryFactory factory = new FgfGeometryFactory())
            using (IGeometry geometry = factory.CreateGeometryFromFgf(fgf))
            {
                // Any other derived type, such as a multi-geometry, falls through and returns null
                // after the factory and geometry are disposed.
                switch (geometry.DerivedType)
                {
                    case GeometryType.GeometryType_Point:
                        IDirectPosition position = ((IPoint)geometry).Position;
                        return new Renritor.Graphic.Point(position.X, position.Y, position.Z);
                    case GeometryType.GeometryType_LineString:
                        return ToLineString(((ILineString)geometry).Positions, new Renritor.Graphic.LineString());
                    case GeometryType.GeometryType_Polygon:
                        // The product's polygon has one ring: the exterior one.
                        return ToLineString(((IPolygon)geometry).ExteriorRing.Positions, new Renritor.Graphic.Polygon());
                }
            }
            return null;
        }

        private static Renritor.Graphic.LineString ToLineString(DirectPositionCollection positions, Renritor.Graphic.LineString line)
        {
            foreach (IDirectPosition position in positions)
            {
                line.Add(new LinePoint(position.X, position.Y, Interpretations.Straight) { Z = position.Z });
            }
            return line;
        }

        public unsafe rp* ConvertPoint(Renritor.Graphic.Point point)
        {
            return Write(GeometryType.GeometryType_Point, w => WritePosition(w, point.X, point.Y, point.Z));
        }

        public unsafe rp* ConvertLineString(Renritor.Graphic.LineString lineString)
        {
            return Write(GeometryType.GeometryType_LineString, w => WritePositions(w, lineString, false));
        }

        public unsafe rp* ConvertPolygon(Renritor.Graphic.Polygon polygon)
        {
            return Write(GeometryType.GeometryType_Polygon, w =>
            {
                // Ring count: only the one ring is written, so a polygon never carries interior
                // rings.
                w.Write(1);
                WritePositions(w, polygon, true);
            });
        }

        private bool HasZ
        {
            // Any setting other than 2D, including 3D, writes Z.
            get { return _dimensionality != Renritor.GeometryConverter.API.Dimensionality.Dimension2d; }
        }

        private unsafe rp* Write(GeometryType type, Action<BinaryWriter> body)
        {
            // ToArray is called after disposing the writer has closed the stream, which
            // MemoryStream still allows.
            MemoryStream stream = new MemoryStream();
            using (BinaryWriter writer = new BinaryWriter(stream))
            {
                writer.Write((int)type);
                writer.Write(HasZ ? (int)OSGeo.FDO.Geometry.Dimensionality.Dimensionality_Z : (int)OSGeo.FDO.Geometry.Dimensionality.Dimensionality_XY);
                body(writer);
            }
            byte[] fgf = stream.ToArray();
            // Makes two separate global allocations. The caller must free the Fgf buffer and then
            // the record, as Converter.ConvertTo does.
            rp* record = (rp*)Marshal.AllocHGlobal(sizeof(rp));
            record->Length = fgf.Length;
            record->Fgf = (byte*)Marshal.AllocHGlobal(fgf.Length);
            Marshal.Copy(fgf, 0, new IntPtr(record->Fgf), fgf.Length);
            return record;
        }

        private void WritePositions(BinaryWriter writer, Renritor.Graphic.LineString line, bool closeRing)
        {
            // Closes the ring only when the first and last points differ in X or Y; Z is not
            // compared. Example: the square (0,0),(1,0),(1,1),(0,1) writes a count of 5 and
            // repeats (0,0). A ring already ending at (0,0) is written as it is, and an empty ring
            // writes a count of 0.
            bool close = closeRing && line.Count > 0
                && (line[0].X != line[line.Count - 1].X || line[0].Y != line[line.Count - 1].Y);
            writer.Write(line.Count + (close ? 1 : 0));
            for (int i = 0; i < line.Count; i++)
            {
                WritePosition(writer, line[i].X, line[i].Y, line[i].Z);
            }
            if (close)
            {
                WritePosition(writer, line[0].X, line[0].Y, line[0].Z);
            }
        }

        private void WritePosition(BinaryWriter writer, double x, double y, double z)
        {
            writer.Write(x);
            writer.Write(y);
            // Z is written only when HasZ is true, matching the dimensionality that Write put in
            // the header.
            if (HasZ)
            {
                writer.Write(z);
            }
        }
    }
}
