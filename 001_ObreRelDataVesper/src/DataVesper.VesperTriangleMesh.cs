using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using ObreRel.Core.Geo;
using Ignytion.Core.Extensions.EventHandlerGenericExtensions;

namespace ObreRel.Data.Vesper {
    /// <summary>
    /// Class: VesperTriangleMesh
    /// </summary>
    public class VesperTriangleMesh : VesperElement {
        #region Private Fields
        // Arrays
        private readonly List<VesperTriangleFace> _faces = new List<VesperTriangleFace>();
        /// <summary>
        /// Each texture face indexes this list the way each triangle face indexes _vertices, and
        /// the textured overload appends one texture face per triangle face.
        /// </summary>
        private readonly List<VesperTextureFace> _textureFaces = new List<VesperTextureFace>();
        private readonly List<GeoVector3D> _textureVertices = new List<GeoVector3D>();
        private readonly List<GeoVector3D> _vertices = new List<GeoVector3D>();
        #endregion

        #region Ctor
        /// <summary>
        /// Public, parameterless constructor.
        /// </summary>
        public VesperTriangleMesh () {
            Initialize();
        }
        #endregion

        #region Base Handlers
        /// <summary>
        /// Initializes the element instance.
        /// </summary>
        private void Initialize() {
            Name = string.Empty;
        }

        /// <summary>
        /// Read the element from the BinaryReader instance.
        /// </summary>
        /// <param name="br">A reference to BinaryReader object to stream the information from.</param>
        public override void Read(BinaryReader br) {
            // Default to double precision.
            Read (br, true);
        }

        /// <summary>
        ///  Reads the element from the BinaryReader instance, using the specified bit 
        ///  precision flags to stream the floating point fields.
        /// </summary>
        /// <param name="br">A reference to BinaryReader object to stream the information from.</param>
        /// <param name="doublePrecision">Indicates if double precision floating point values should 
        /// be used when streaming the floating point fields.</param>
        public override void Read(BinaryReader br, bool doublePrecision) {
            // Any failure in seeking, the header or the arrays is rethrown as a VesperException
            // with reason FileIO, so IsRead stays unchanged when reading fails.
            try {
                // Seek to the start of the element chunk.
                br.BaseStream.Seek (FilePosition, SeekOrigin.Begin);

                // Read and discard the element chunk length.
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // Read the header.
                Name = VesperFormat.ReadBinString(br);
                // The four counts come before any array data, so their order here must match the
                // order the writer emits them in.
                int vertexCount = br.ReadInt32();
                int faceCount = br.ReadInt32();
                int textureVertexCount = br.ReadInt32();
                int textureFaceCount = br.ReadInt32();

                // Read the arrays.
                VesperFormat.Read (br, _vertices, vertexCount, doublePrecision);
                // Faces are read with no precision flag because they hold only integer indices and
                // a material id.
                VesperFormat.Read (br, _faces, faceCount);
                // A zero count means the writer emitted no texture array at all, so the read is
                // skipped to stay aligned with the stream.
                if (textureVertexCount != 0) {
                    VesperFormat.Read(br, _textureVertices, textureVertexCount, doublePrecision);
                }
                if (textureFaceCount != 0) {
                    VesperFormat.Read (br, _textureFaces, textureFaceCount);
                }

                // Read the element sub-element's chunk.
                for (int i = 0; i < Elements.Count; i++) {
                    // Sub-elements are read after the arrays because the writer places them after
                    // the arrays inside this chunk.
                    Elements[i].Read (br, doublePrecision);
                }

            }
            catch (Exception ex) {
                throw new VesperException(
                    string.Format (CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType),
                    ex, VesperExceptionReason.FileIO);
            }

            // Reset the dirty flag.
            IsRead = true;
        }

        /// <summary>
        /// Writes the element to the BinaryWriter instance.
        /// </summary>
        /// <param name="bw">A reference to BinaryWriter object to write the information to.</param>
        public override void Write(BinaryWriter bw) {
            // Default to double precision.
            Write (bw, true);
        }

        /// <summary>
        /// Writes the element to the BinaryReader instance, using the specified bit 
        /// precision flags to stream the floating point fields.
        /// </summary>
        /// <param name="bw">A reference to BinaryReader object to write the information to.</param>
        /// <param name="doublePrecision">Indicates if double precision floating point values should 
        /// be used when writing the floating point fields.</param>
        public override void Write(BinaryWriter bw, bool doublePrecision) {
            // Stays -1 if writing the chunk head throws, but the catch rethrows, so -1 never
            // reaches FilePosition.
            long chunkPosition = -1;

            try {
                // Writes a placeholder head and returns its stream position, so the real length
                // can be patched in by WriteChunkLength once the body is written.
                chunkPosition = VesperFormat.WriteChunkHead(bw, doublePrecision);

                // Write the header.
                VesperFormat.WriteBinString(bw, Name);
                bw.Write(_vertices.Count);
                bw.Write(_faces.Count);
                bw.Write(_textureVertices.Count);
                bw.Write(_textureFaces.Count);

                // Write array counts and contents.
                VesperFormat.Write(bw, _vertices, doublePrecision);
                VesperFormat.Write(bw, _faces);
                // Empty texture arrays are omitted so the body matches what Read expects when the
                // header count is zero.
                if (_textureVertices.Count != 0) {
                    VesperFormat.Write(bw, _textureVertices, doublePrecision);
                }
                if (_textureFaces.Count != 0) {
                    VesperFormat.Write(bw, _textureFaces);
                }

                // Write sub-elements.
                for (int i = 0; i < Elements.Count; i++) {
                    Elements[i].Write (bw, doublePrecision);
                }

                // Write the updated length of the element chunk.
                VesperFormat.WriteChunkLength(bw, doublePrecision, chunkPosition);

            }
            catch (Exception ex) {
                throw new VesperException(
                    string.Format (CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType),
                    ex, VesperExceptionReason.FileIO);
            }

            // Reset the dirty flag.
            IsWritten = true;
            // Records where this chunk now lives, so a later Read(br) seeks to the copy just
            // written.
            FilePosition = chunkPosition;
        }

        /// <summary>
        /// Clears data members and removes references.
        /// </summary>
        /// <param name="initialize">Indicates whether the container is to be initialized as well as the element</param>
        /// <param name="removeElements">Indicates whether the container is to remove all references to the
        /// elements it contains.</param>
        public override void Clear(bool initialize, bool removeElements) {
            _vertices.Clear();
            _faces.Clear();
            _textureVertices.Clear();
            _textureFaces.Clear();
            // The mesh arrays are emptied before the base clear and the optional
            // re-initialization, which resets Name to empty.
            base.Clear(initialize, removeElements);
            if (initialize) Initialize();
        }

        public override string AsString() {
            StringBuilder s = new StringBuilder();
            s.Append (base.AsString());
            s.AppendFormat (CultureInfo.CurrentCulture, "Name : {0}\n", Name);
            s.AppendFormat (CultureInfo.CurrentCulture, "Vertices : {0}\n", _vertices.Count);
            s.AppendFormat(CultureInfo.CurrentCulture, "Faces : {0}\n\n", _faces.Count);
            s.AppendFormat(CultureInfo.CurrentCulture, "Texture Vertices : {0}\n", _textureVertices.Count);
            s.AppendFormat(CultureInfo.CurrentCulture, "Texture Faces : {0}\n\n", _textureFaces.Count);
            s.Append("--- Vertices ---\n");
            for (int i = 0; i < _vertices.Count; i++) {
                s.AppendFormat (CultureInfo.CurrentCulture, "[{0}] {1}, {2}, {3}\n",
                    i, _vertices[i].X, _vertices[i].Y, _vertices[i].Z);
            }
            s.Append("\n--- Faces ---\n");
            for (int i = 0; i < _faces.Count; i++) {
                s.AppendFormat(CultureInfo.CurrentCulture, "[{0}] {1}, {2}, {3}, {4}\n",
                    i, _faces[i].IndexA, _faces[i].IndexB, _faces[i].IndexC, _faces[i].MaterialId);
            }
            s.Append("\n--- Texture Vertices ---\n");
            for (int i = 0; i < _textureVertices.Count; i++) {
                s.AppendFormat(CultureInfo.CurrentCulture, "[{0}] {1}, {2}, {3}\n",
                    i, _textureVertices[i].X, _textureVertices[i].Y, _textureVertices[i].Z);
            }
            s.Append("\n--- Texture Faces ---\n");
            for (int i = 0; i < _textureFaces.Count; i++) {
                s.AppendFormat(CultureInfo.CurrentCulture, "[{0}] {1}, {2}, {3}\n",
                    i, _textureFaces[i].IndexA, _textureFaces[i].IndexB, _textureFaces[i].IndexC);
            }
            return s.ToString();
        }
        #endregion

        #region From Surface Points
        /// <summary>
        /// Triggers when the process has started.
        /// </summary>
        public event EventHandler<MeshFromSurfacePointsBeginEventArgs> MeshFromSurfacePointsBegin;

        /// <summary>
        /// Triggers when process has ended.
        /// </summary>
        public event EventHandler<MeshFromSurfacePointsEndEventArgs> MeshFromSurfacePointsEnd;

        /// <summary>
        /// Triggers to synchronize progress during mesh creation.
        /// </summary>
        public event EventHandler<MeshFromSurfacePointsProgressEventArgs> MeshFromSurfacePointsProgress;

        /// <summary>
        /// Creates the surface's mesh from its corresponding vertex set. 
        /// </summary>
        /// <param name="surfacePoints">A reference to the surface's vertex set to create the mesh from.</param>
        /// <returns>An integer indicating the number of vertices in the mesh. This method
        /// appends to the existing vertices and faces and doesn't empty them before
        /// proceeding with the creation process.</returns>
        /// <param name="materialId">Material ID</param>
        /// <param name="shiftX">Shift for X Coordinate</param>
        /// <param name="shiftY">Shift for Y Coordinate</param>
        /// <remarks>
        /// <para>The array holds three coordinates per point and nine values per triangle.</para>
        /// </remarks>
        public int FromSurfacePoints(double[] surfacePoints, int materialId, double shiftX, double shiftY) {
            int totalPoints = surfacePoints.Length;
            // Nine doubles make one triangle, three points of X, Y, Z each. Any remainder after
            // division by nine is ignored, so 20 values give 2 triangles.
            int triangleCount = totalPoints / 9;

            // Start Event
            bool fireProgress = false;
            if (MeshFromSurfacePointsBegin != null) {
                fireProgress = true;
            }

            // Progress is reported about progressDivisor times in total. For 200,000 triangles the
            // divisor is 40 and an event fires every 5,000 triangles.
            int progressDivisor = 10;
            if (triangleCount >= 50000) {
                progressDivisor = 20;
            }
            if (triangleCount >= 100000) {
                progressDivisor = 40;
            }
            if (triangleCount >= 500000) {
                progressDivisor = 50;
            }
            if (triangleCount >= 1000000) {
                progressDivisor = 100;
            }
            int progressIncrement = triangleCount / progressDivisor;
            int lastStep = progressIncrement;
            // With fewer than 20 triangles the increment is 0 or 1, which would raise an event on
            // nearly every triangle, so progress events are turned off.
            if (progressIncrement <= 1) {
                fireProgress = false;
            }
            // Progress events are only raised when the Begin event has a subscriber, even if
            // Progress has one.
            if (MeshFromSurfacePointsBegin != null) {
                OnMeshFromSurfacePointsBegin (new MeshFromSurfacePointsBeginEventArgs (totalPoints, triangleCount));
            }

            // String to integer table for easy lookup.
            Hashtable positionTable = new Hashtable (totalPoints);

            // Build dictionary of vertices. Faces are defined by vertex IDs.
            // All identical vertices are being merged.
            int position = 0;
            // Identical vertices are merged through a string key built from the shifted
            // coordinates. "R" formatting round-trips each double exactly, so only bit-identical
            // positions share an index.
            for (int i = 0; i < triangleCount; i++) {
                GeoVector3D[] pts = new GeoVector3D[3];
                string[] names = new string[3];
                for (int j = 0; j < 3; j++) {
                    pts[j].X = surfacePoints[position] + shiftX;
                    pts[j].Y = surfacePoints[position + 1] + shiftY;
                    pts[j].Z = surfacePoints[position + 2];
                    // The three values are joined with a separator, so two different points
                    // produce different key strings.
                    names[j] = string.Format(CultureInfo.InvariantCulture, "{0:R},{1:R},{2:R}", pts[j].X, pts[j].Y, pts[j].Z);
                    position += 3;
                }

                int[] indexes = new int[3];
                for (int j = 0; j < 3; j++) {
                    // Vertices already in _vertices from an earlier call are not in this table, so
                    // merging only happens within a single call.
                    if (positionTable.ContainsKey (names[j])) {
                        indexes[j] = (int) positionTable[names[j]];
                    }
                    else {
                        _vertices.Add (pts[j]);
                        indexes[j] = _vertices.Count - 1;
                        positionTable.Add (names[j], indexes[j]);
                    }
                }

                // Add face.
                if (ReverseFaceOrder(_vertices[indexes[0]], _vertices[indexes[1]], _vertices[indexes[2]])) {
                    _faces.Add (new VesperTriangleFace (indexes [2], indexes [1], indexes [0], materialId));
                }
                else {
                    _faces.Add (new VesperTriangleFace (indexes [0], indexes [1], indexes [2], materialId));
                }

                // If not a performance issue, raise progress event.
                if (fireProgress && i >= lastStep) {
                    lastStep += progressIncrement;
                    OnMeshFromSurfacePointsProgress(new MeshFromSurfacePointsProgressEventArgs(totalPoints, triangleCount, Vertices.Count, Faces.Count, i));
                }
            }

            // Clear the lookup table.
            positionTable.Clear();

            // Trigger the end event.
            if (MeshFromSurfacePointsEnd != null) {
                OnMeshFromSurfacePointsEnd (new MeshFromSurfacePointsEndEventArgs (
                    totalPoints, triangleCount, Vertices.Count, Faces.Count));
            }

            // Returns the total vertex count including vertices added by earlier calls, not just
            // the ones added by this call.
            return _vertices.Count;
        }

        /// <summary>
        /// Same merging as the overload without texture, plus one texture face per triangle from
        /// planar XY mapping. A negative materialId marks corridor surfaces, and the stored id is
        /// its absolute value.
        /// </summary>
        public int FromSurfacePoints(double[] surfacePoints, int materialId,
                            double uRepeat, double vRepeat, double shiftX, double shiftY) {
            int totalPoints = surfacePoints.Length;
            int triangleCount = totalPoints / 9;

            // Start Event
            bool fireProgress = false;
            if (MeshFromSurfacePointsBegin != null) {
                fireProgress = true;
            }

            int progressDivisor = 10;
            if (triangleCount >= 50000) {
                progressDivisor = 20;
            }
            if (triangleCount >= 100000) {
                progressDivisor = 40;
            }
            if (triangleCount >= 500000) {
                progressDivisor = 50;
            }
            if (triangleCount >= 1000000) {
                progressDivisor = 100;
            }
            int progressIncrement = triangleCount / progressDivisor;
            int lastStep = progressIncrement;
            if (progressIncrement <= 1) {
                fireProgress = false;
            }
            if (MeshFromSurfacePointsBegin != null) {
                OnMeshFromSurfacePointsBegin (new MeshFromSurfacePointsBeginEventArgs (totalPoints, triangleCount));
            }
            // For corridor surfaces the winding rule is inverted further down, giving clockwise
            // faces in XY.
            bool isTagCivil3DCorridor = false;
            if (materialId < 0) {
                isTagCivil3DCorridor = true;
                materialId = -materialId;
            }

            // Check repeat data.
            if (uRepeat == 0.0) {
                uRepeat = 1.0;
            }
            if (vRepeat == 0.0) {
                vRepeat = 1.0;
            }

            // Find the bounds in XY.
            double xMin = double.MaxValue;
            double yMin = double.MaxValue;
            double xMax = double.MinValue;
            double yMax = double.MinValue;
            int position = 0;
            // The bounds cover every full point, including points beyond the last whole triangle,
            // so they can be wider than the mesh itself.
            for (int i = 0; i < totalPoints / 3; i++) {
                double x = surfacePoints[position] + shiftX;
                double y = surfacePoints[position + 1] + shiftY;
                if (x < xMin) {
                    xMin = x;
                }
                if (x > xMax) {
                    xMax = x;
                }
                if (y < yMin) {
                    yMin = y;
                }
                if (y > yMax) {
                    yMax = y;
                }
                position += 3;
            }
            // If all points share an X (or a Y), the delta is 0 and that texture coordinate
            // is set to 0.
            double xDelta = xMax - xMin;
            double yDelta = yMax - yMin;

            // String to integer tables for easy lookup.
            Hashtable positionTable = new Hashtable (totalPoints);
            Hashtable texturePositionTable = new Hashtable (totalPoints);

            // Build dictionary of vertices. Faces are defined by vertex IDs.
            // All identical vertices are being merged.
            position = 0;
            for (int i = 0; i < triangleCount; i++) {
                GeoVector3D[] pts = new GeoVector3D[3];
                string[] names = new string[3];
                for (int j = 0; j < 3; j++) {
                    pts[j].X = surfacePoints[position] + shiftX;
                    pts[j].Y = surfacePoints[position + 1] + shiftY;
                    pts[j].Z = surfacePoints[position + 2];
                    names[j] = string.Format(CultureInfo.InvariantCulture, "{0:R},{1:R},{2:R}", pts[j].X, pts[j].Y, pts[j].Z);
                    position += 3;
                }

                int[] indexes = new int[3];
                for (int j = 0; j < 3; j++) {
                    if (positionTable.ContainsKey (names[j])) {
                        indexes[j] = (int) positionTable[names[j]];
                    }
                    else {
                        _vertices.Add (pts[j]);
                        indexes[j] = _vertices.Count - 1;
                        positionTable.Add (names[j], indexes[j]);
                    }
                }

                // Generate texture vertices.
                int[] textureIndexes = new int[3];
                GeoVector3D[] texturePts = new GeoVector3D[3];
                for (int j = 0; j < 3; j++) {
                    // Repeat texture if repeat rate is negative, stretch texture otherwise.
                    if (uRepeat < 0) {
                        texturePts[j].X = (xDelta == 0.0 ? 0.0 : (pts[j].X - xMin) / xDelta) * Math.Abs (uRepeat);
                    }
                    else {
                        texturePts[j].X = (xDelta == 0.0 ? 0.0 : (pts[j].X - xMin) / xDelta) * (xDelta / uRepeat);
                    }
                    if (vRepeat < 0) {
                        texturePts[j].Y = (yDelta == 0.0 ? 0.0 : (pts[j].Y - yMin) / yDelta) * Math.Abs (vRepeat);
                    }
                    else {
                        texturePts[j].Y = (yDelta == 0.0 ? 0.0 : (pts[j].Y - yMin) / yDelta) * (yDelta / vRepeat);
                    }
                    // Texture vertices are merged by an exact key in the same way as vertices, so
                    // a texture vertex may be shared by faces whose mesh vertices differ.
                    string name = string.Format(CultureInfo.InvariantCulture, "{0:R},{1:R}", texturePts[j].X, texturePts[j].Y);
                    if (texturePositionTable.ContainsKey (name)) {
                        textureIndexes[j] = (int) texturePositionTable[name];
                    }
                    else {
                        _textureVertices.Add (texturePts[j]);
                        textureIndexes[j] = _textureVertices.Count - 1;
                        texturePositionTable.Add (name, textureIndexes[j]);
                    }
                }

                // Add face.
                if (ReverseFaceOrder(_vertices[indexes[0]], _vertices[indexes[1]], _vertices[indexes[2]])) {
                    if (isTagCivil3DCorridor) {
                        _faces.Add (new VesperTriangleFace (indexes [0], indexes [1], indexes [2], materialId));
                        _textureFaces.Add (new VesperTextureFace(textureIndexes[0], textureIndexes[1], textureIndexes[2]));
                    }
                    else {
                        _faces.Add(new VesperTriangleFace(indexes [2], indexes [1], indexes [0], materialId));
                        _textureFaces.Add (new VesperTextureFace(textureIndexes[2], textureIndexes[1], textureIndexes[0]));
                    }
                }
                else {
                    if (isTagCivil3DCorridor) {
                        _faces.Add(new VesperTriangleFace(indexes [2], indexes [1], indexes [0], materialId));
                        _textureFaces.Add(new VesperTextureFace(textureIndexes[2], textureIndexes[1], textureIndexes[0]));
                    }
                    else {
                        _faces.Add(new VesperTriangleFace(indexes [0], indexes [1], indexes [2], materialId));
                        _textureFaces.Add(new VesperTextureFace(textureIndexes[0], textureIndexes[1], textureIndexes[2]));
                    }
                }

                // If not a performance issue, raise progress event.
                if (fireProgress && i >= lastStep) {
                    lastStep += progressIncrement;
                    OnMeshFromSurfacePointsProgress(new MeshFromSurfacePointsProgressEventArgs(totalPoints, triangleCount, Vertices.Count, Faces.Count, i));
                }
            }

            // Clear the lookup tables.
            positionTable.Clear();
            texturePositionTable.Clear();

            // Trigger the end event.
            if (MeshFromSurfacePointsEnd != null) {
                OnMeshFromSurfacePointsEnd (new MeshFromSurfacePointsEndEventArgs (
                    totalPoints, triangleCount, Vertices.Count, Faces.Count));
            }

            return _vertices.Count;
        }

        /// <summary>
        /// Examines if the face orientation is appropriate based on the order of its points.
        /// </summary>
        /// <param name="p1">A reference to the face's first point for evaluation</param>
        /// <param name="p2">A reference to the face's second point for evaluation</param>
        /// <param name="p3">A reference to the face's third point for evaluation</param>
        /// <returns>Returns true if orientation of face is wrong, false otherwise.</returns>
        private static bool ReverseFaceOrder (GeoVector3D p1, GeoVector3D p2, GeoVector3D p3) {
            // This is the Z component of (p2 - p1) × (p3 - p1). It is negative for a clockwise
            // turn in XY. Z is ignored.
            if (((p2.X - p1.X) * (p3.Y - p1.Y) - (p3.X - p1.X) * (p2.Y - p1.Y)) < 0) {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Handler to trigger the MeshFromSurfacePointsBegin event.
        /// </summary>
        /// <param name="e">A reference to the instance of MeshFromSurfacePointsBeginEventArgs
        /// to use when firing the event.</param>
        private void OnMeshFromSurfacePointsBegin (MeshFromSurfacePointsBeginEventArgs e) {
            // RaiseEvent comes from an extension; callers only reach here after checking the event
            // for null.
            MeshFromSurfacePointsBegin.RaiseEvent(this, e);
        }

        /// <summary>
        /// Handler to trigger the MeshFromSurfacePointsEnd event.
        /// </summary>
        /// <param name="e">A reference to the instance of MeshFromSurfacePointsEndEventArgs
        /// to use when firing the event.</param>
        private void OnMeshFromSurfacePointsEnd (MeshFromSurfacePointsEndEventArgs e) {
            MeshFromSurfacePointsEnd.RaiseEvent(this, e);
        }

        /// <summary>
        /// Handler to trigger the MeshFromSurfacePointsProgress event.
        /// </summary>
        /// <param name="e">Instance of MeshFromSurfacePointsProgressEventArgs to use when firing the event.</param>
        private void OnMeshFromSurfacePointsProgress (MeshFromSurfacePointsProgressEventArgs e) {
            MeshFromSurfacePointsProgress.RaiseEvent(this, e);
        }
        #endregion

        #region Element Methods
        public override VesperElementType ElementType {
            get { return VesperElementType.TriangleMesh; }
        }

        public override int ElementVersion {
            get { return 1; }
        }

        /// <summary>
        /// Meshes can be loaded one at a time, because each chunk carries its own FilePosition.
        /// </summary>
        public override bool AllowIndividualReading {
            get { return true; }
        }

        public override bool AllowSelection {
            get { return true; }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets or sets mesh's name.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Gets vertices.
        /// </summary>
        public IList<GeoVector3D> Vertices {
            // This returns the live list, not a copy, so changes made by callers alter what Write
            // emits and the indices the faces depend on.
            get { return _vertices; }
        }

        /// <summary>
        /// Gets triangle faces.
        /// </summary>
        public IList<VesperTriangleFace> Faces {
            get { return _faces; }
        }

        /// <summary>
        /// Gets texture vertices.
        /// </summary>
        public IList<GeoVector3D> TextureVertices {
            get { return _textureVertices; }
        }

        /// <summary>
        /// Gets texture faces.
        /// </summary>
        public IList<VesperTextureFace> TextureFaces {
            get { return _textureFaces; }
        }
        #endregion
    }
}
