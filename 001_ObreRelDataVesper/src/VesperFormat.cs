/*
 * Collects the low-level binary layouts shared by the element classes. These cover length-prefixed
 * strings, chunk length fields, and flat runs of vectors, triangle and texture faces, spline knots
 * and VesperCivil3DPoint records. Floating values go out as double or float according to the
 * doublePrecision flag. Each Read overload consumes exactly what the matching Write produced, and
 * the caller supplies an item count that is written separately. Chunks are written in two steps:
 * WriteChunkHead reserves a length field and returns its position, the caller writes the body, and
 * WriteChunkLength seeks back to fill in the real size.
 */
using System.Collections.Generic;
using System.IO;

using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper {
    public static class VesperFormat {
        /// <summary>
        /// Writes a zero placeholder, 8 bytes for double precision and 4 otherwise; that width sets
        /// the size of the length field for the whole chunk.
        /// </summary>
        public static void WriteTemporaryChunkLength(BinaryWriter bw, bool doublePrecision) {
            if (doublePrecision) {
                bw.Write((long)0);
            }
            else {
                bw.Write(0);
            }
        }

        public static void WriteActualChunkLength(BinaryWriter bw, bool doublePrecision, long chunkSize) {
            if (doublePrecision) {
                bw.Write(chunkSize);
            }
            else {
                // In single precision the size is narrowed to int to fit the 4-byte field.
                bw.Write((int)chunkSize);
            }
        }

        /// <summary>
        /// lengthPosition must be the value WriteChunkHead returned, and the stream must be
        /// seekable. The size counts only the bytes after the length field: with the head at 100
        /// and the stream at 150, double precision gives 150 - 100 - 4 - 4 = 42, and single
        /// precision gives 150 - 100 - 4 = 46.
        /// </summary>
        public static void WriteChunkLength(BinaryWriter bw, bool doublePrecision, long lengthPosition) {
            long currentPosition = bw.BaseStream.Position;
            long chunkSize = currentPosition - lengthPosition - sizeof(int); // we already have a 4 byte int
            if (doublePrecision) {
                chunkSize -= sizeof(int); // don't forget the extra int
            }

            // Seeking back to currentPosition afterwards leaves the writer where the body ended,
            // so writing can continue after the chunk.
            bw.BaseStream.Seek(lengthPosition, SeekOrigin.Begin); // seek back
            WriteActualChunkLength(bw, doublePrecision, chunkSize);
            bw.BaseStream.Seek(currentPosition, SeekOrigin.Begin);
        }

        public static long WriteChunkHead(BinaryWriter bw, bool doublePrecision) {
            long lengthPosition = bw.BaseStream.Position;
            WriteTemporaryChunkLength(bw, doublePrecision);
            return lengthPosition;
        }

        /// <summary>
        /// Reads the field in the width it was written with; the value is the body size, the bytes
        /// that follow this field.
        /// </summary>
        public static long ReadChunkLength(BinaryReader br, bool doublePrecision) {
            long chunkLength = 0;
            if (doublePrecision) {
                chunkLength = br.ReadInt64();
            }
            else {
                chunkLength = br.ReadInt32();
            }
            return chunkLength;
        }

        /// <summary>
        /// Stores an Int32 character count, the characters in the writer's encoding, then one zero
        /// byte. Null and empty both store a count of 0, so null reads back as an empty string;
        /// "AB" in UTF-8 takes 4 + 2 + 1 = 7 bytes.
        /// </summary>
        public static void WriteBinString(BinaryWriter bw, string text) {
            if (string.IsNullOrEmpty(text)) {
                bw.Write(0);
            }
            else {
                bw.Write(text.Length);
                // The count is in chars, not bytes, which is why ReadBinString uses ReadChars; the
                // reader must use the same encoding as the writer.
                bw.Write(text.ToCharArray());
            }
            bw.Write((byte)0); // null-terminate the string
        }

        public static string ReadBinString(BinaryReader br) {
            string text = string.Empty;
            int length = br.ReadInt32();

            // A zero or negative count reads no characters, but the trailing zero byte is still
            // consumed, so the next field stays aligned.
            if (length > 0) {
                text = new string(br.ReadChars(length));
            }
            br.ReadByte(); // it was null-terminated

            return text;
        }

        /// <summary>
        /// Writes X, Y and Z for each vector with no count and no separators, 24 bytes each in
        /// double precision and 12 in single.
        /// </summary>
        public static void Write(BinaryWriter bw, IList<GeoVector3D> vectors, bool doublePrecision) {
            if (doublePrecision) {
                for (int i = 0; i < vectors.Count; i++) {
                    bw.Write(vectors[i].X);
                    bw.Write(vectors[i].Y);
                    bw.Write(vectors[i].Z);
                }
            }
            else {
                for (int i = 0; i < vectors.Count; i++) {
                    bw.Write((float)vectors[i].X);
                    bw.Write((float)vectors[i].Y);
                    bw.Write((float)vectors[i].Z);
                }
            }
        }

        /// <summary>
        /// Appends count vectors to the list; single-precision values cannot regain the digits lost
        /// when they were written.
        /// </summary>
        public static void Read(BinaryReader br, IList<GeoVector3D> vectors, int count, bool doublePrecision) {
            if (doublePrecision) {
                for (int i = 0; i < count; i++) {
                    vectors.Add(new GeoVector3D(br.ReadDouble(), br.ReadDouble(), br.ReadDouble()));
                }
            }
            else {
                for (int i = 0; i < count; i++) {
                    vectors.Add(new GeoVector3D(br.ReadSingle(), br.ReadSingle(), br.ReadSingle()));
                }
            }
        }

        /// <summary>
        /// Each face is four Int32 values, 16 bytes, with no precision variant; the texture faces
        /// below drop MaterialId and take 12 bytes.
        /// </summary>
        public static void Write(BinaryWriter bw, IList<VesperTriangleFace> faces) {
            for (int i = 0; i < faces.Count; i++) {
                bw.Write(faces[i].IndexA);
                bw.Write(faces[i].IndexB);
                bw.Write(faces[i].IndexC);
                bw.Write(faces[i].MaterialId);
            }
        }

        public static void Write(BinaryWriter bw, IList<VesperTextureFace> faces) {
            for (int i = 0; i < faces.Count; i++) {
                bw.Write(faces[i].IndexA);
                bw.Write(faces[i].IndexB);
                bw.Write(faces[i].IndexC);
            }
        }

        public static void Read(BinaryReader br, IList<VesperTriangleFace> faces, int count) {
            for (int i = 0; i < count; i++) {
                faces.Add(new VesperTriangleFace(
                    br.ReadInt32(),
                    br.ReadInt32(),
                    br.ReadInt32(),
                    br.ReadInt32()));
            }
        }

        public static void Read(BinaryReader br, IList<VesperTextureFace> faces, int count) {
            for (int i = 0; i < count; i++) {
                faces.Add(new VesperTextureFace(
                    br.ReadInt32(),
                    br.ReadInt32(),
                    br.ReadInt32()));
            }
        }

        /// <summary>
        /// Each knot is its two type values followed by exactly three points, so Points must hold
        /// at least three entries.
        /// </summary>
        public static void Write(BinaryWriter bw, IList<VesperSplineKnot> knots, bool doublePrecision) {
            if (doublePrecision) {
                for (int i = 0; i < knots.Count; i++) {
                    bw.Write(knots[i].KnotType);
                    bw.Write(knots[i].LineType);
                    for (int j = 0; j < 3; j++) {
                        bw.Write(knots[i].Points[j].X);
                        bw.Write(knots[i].Points[j].Y);
                        bw.Write(knots[i].Points[j].Z);
                    }
                }
            }
            else {
                for (int i = 0; i < knots.Count; i++) {
                    bw.Write(knots[i].KnotType);
                    bw.Write(knots[i].LineType);
                    for (int j = 0; j < 3; j++) {
                        bw.Write((float)knots[i].Points[j].X);
                        bw.Write((float)knots[i].Points[j].Y);
                        bw.Write((float)knots[i].Points[j].Z);
                    }
                }
            }
        }

        public static void Read(BinaryReader br, IList<VesperSplineKnot> knots, int count, bool doublePrecision) {
            if (doublePrecision) {
                for (int i = 0; i < count; i++) {
                    // The two type values are read as Int32 before the points, in the order Write
                    // uses.
                    VesperSplineKnot knot = new VesperSplineKnot(br.ReadInt32(), br.ReadInt32());
                    for (int j = 0; j < 3; j++) {
                        knot.Points[j].X = br.ReadDouble();
                        knot.Points[j].Y = br.ReadDouble();
                        knot.Points[j].Z = br.ReadDouble();
                    }
                    knots.Add(knot);
                }
            }
            else {
                for (int i = 0; i < count; i++) {
                    VesperSplineKnot knot = new VesperSplineKnot(br.ReadInt32(), br.ReadInt32());
                    for (int j = 0; j < 3; j++) {
                        knot.Points[j].X = br.ReadSingle();
                        knot.Points[j].Y = br.ReadSingle();
                        knot.Points[j].Z = br.ReadSingle();
                    }
                    knots.Add(knot);
                }
            }
        }

        /// <summary>
        /// Each point is four coordinate values from Point[0] to Point[3], then Number, Name and
        /// RawDescription.
        /// </summary>
        public static void Write(BinaryWriter bw, IList<VesperCivil3DPoint> points, bool doublePrecision) {
            if (doublePrecision) {
                for (int i = 0; i < points.Count; i++) {
                    for (int j = 0; j < 4; j++) {
                        bw.Write(points[i].Point[j]);
                    }
                    bw.Write(points[i].Number);
                    VesperFormat.WriteBinString(bw, points[i].Name);
                    VesperFormat.WriteBinString(bw, points[i].RawDescription);
                }
            }
            else {
                for (int i = 0; i < points.Count; i++) {
                    for (int j = 0; j < 4; j++) {
                        bw.Write((float)points[i].Point[j]);
                    }
                    bw.Write(points[i].Number);
                    VesperFormat.WriteBinString(bw, points[i].Name);
                    VesperFormat.WriteBinString(bw, points[i].RawDescription);
                }
            }
        }

        public static void Read(BinaryReader br, IList<VesperCivil3DPoint> points, int count, bool doublePrecision) {
            if (doublePrecision) {
                for (int i = 0; i < count; i++) {
                    double[] coords = new double[4];
                    coords[0] = br.ReadDouble();
                    coords[1] = br.ReadDouble();
                    coords[2] = br.ReadDouble();
                    coords[3] = br.ReadDouble();
                    int number = br.ReadInt32();
                    string name = VesperFormat.ReadBinString(br);
                    string description = VesperFormat.ReadBinString(br);
                    // The constructor takes the number last, after name and description, although
                    // the stream holds it before them.
                    points.Add(new VesperCivil3DPoint(coords[0], coords[1], coords[2], coords[3], name, description, number));
                }
            }
            else {
                for (int i = 0; i < count; i++) {
                    float[] coords = new float[4];
                    coords[0] = br.ReadSingle();
                    coords[1] = br.ReadSingle();
                    coords[2] = br.ReadSingle();
                    coords[3] = br.ReadSingle();
                    int number = br.ReadInt32();
                    string name = VesperFormat.ReadBinString(br);
                    string description = VesperFormat.ReadBinString(br);
                    points.Add(new VesperCivil3DPoint(coords[0], coords[1], coords[2], coords[3], name, description, number));
                }
            }
        }
    }
}
