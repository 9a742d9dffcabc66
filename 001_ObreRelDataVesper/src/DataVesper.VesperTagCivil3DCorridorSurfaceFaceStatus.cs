using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace ObreRel.Data.Vesper {
    /// <summary>
    /// VesperTagCivil3DCorridorSurfaceFaceStatus provides support for tagging corridor surfaces with a status
    /// value per face. 
    /// </summary>
    public class VesperTagCivil3DCorridorSurfaceFaceStatus : VesperElement {
        #region Private Fields
        /// <summary>
        /// This holds one status value per face of the tagged corridor surface, in face order.
        /// Nothing here checks that count against any mesh.
        /// </summary>
        private readonly List<int> _status =
            new List<int>();
        #endregion

        #region Ctor
        /// <summary>
        /// Public, parameterless constructor.
        /// </summary>
        public VesperTagCivil3DCorridorSurfaceFaceStatus() {
            Initialize();
        }
        #endregion

        #region Base Handlers
        /// <summary>
        /// Initializes the element instance.
        /// </summary>
        private void Initialize() {
        }

        /// <summary>
        /// Read the element from the BinaryReader instance.
        /// </summary>
        /// <param name="br">A reference to BinaryReader object to stream the information from.</param>
        public override void Read(BinaryReader br) {
            // Default to double precision.
            Read(br, true);
        }

        /// <summary>
        ///  Reads the element from the BinaryReader instance, using the specified bit 
        ///  precision flags to stream the floating point fields.
        /// </summary>
        /// <param name="br">A reference to BinaryReader object to stream the information from.</param>
        /// <param name="doublePrecision">Indicates if double precision floating point values should 
        /// be used when streaming the floating point fields.</param>
        public override void Read(BinaryReader br, bool doublePrecision) {
            try {
                // Seek to the start of the element chunk.
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);

                // Read and discard the element chunk length.
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // Read Size information.
                int elements = br.ReadInt32();

                // The count is taken from the file without a bound. A corrupt value either reads
                // to the end of the stream, where the exception is wrapped, or allocates a large
                // amount.
                for (int i = 0; i < elements; i++) {
                    // Values are appended to whatever the list already holds, so reading twice
                    // without Clear duplicates the statuses.
                    _status.Add(br.ReadInt32());
                }

                // Read the element sub-element's chunk.
                for (int i = 0; i < Elements.Count; i++) {
                    Elements[i].Read(br, doublePrecision);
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
            Write(bw, true);
        }

        /// <summary>
        /// Writes the element to the BinaryReader instance, using the specified bit 
        /// precision flags to stream the floating point fields.
        /// </summary>
        /// <param name="bw">A reference to BinaryReader object to write the information to.</param>
        /// <param name="doublePrecision">Indicates if double precision floating point values should 
        /// be used when writing the floating point fields.</param>
        public override void Write(BinaryWriter bw, bool doublePrecision) {
            long chunkPosition = -1;

            try {
                // The body is a count followed by that many Int32 values. doublePrecision only
                // affects the chunk head and sub-elements.
                chunkPosition = VesperFormat.WriteChunkHead(bw, doublePrecision);

                // Write the header.
                bw.Write(_status.Count);

                for (int i = 0; i < _status.Count; i++) {
                    bw.Write(_status[i]);
                }

                // Write sub-elements.
                for (int i = 0; i < Elements.Count; i++) {
                    Elements[i].Write(bw, doublePrecision);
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
            FilePosition = chunkPosition;
        }

        /// <summary>
        /// Clears data members and removes references.
        /// </summary>
        /// <param name="initialize">Indicates whether the container is to be initialized as well as the element</param>
        /// <param name="removeElements">Indicates whether the container is to remove all references to the
        /// elements it contains.</param>
        public override void Clear(bool initialize, bool removeElements) {
            _status.Clear();
            base.Clear(initialize, removeElements);
            if (initialize) Initialize();
        }

        public override string AsString() {
            StringBuilder s = new StringBuilder();
            s.Append(base.AsString());
            // This uses the current culture by default, unlike the invariant formatting used for
            // exception messages.
            s.AppendFormat("Total Status Count : {0}\n\n", _status.Count);
            for (int i = 0; i < _status.Count; i++) {
                s.AppendFormat("[{0}] {1}\n", i, _status[i]);
            }
            return s.ToString();
        }
        #endregion

        #region Element Methods
        public override VesperElementType ElementType {
            get { return VesperElementType.TagCivil3DCorridorSurfaceFaceStatus; }
        }

        public override int ElementVersion {
            get { return 1; }
        }

        /// <summary>
        /// This tag cannot be read by itself; it is read only as part of its enclosing data.
        /// </summary>
        public override bool AllowIndividualReading {
            get { return false; }
        }

        public override bool AllowSelection {
            get { return false; }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets status array.
        /// </summary>
        public IList<int> Status {
            get { return _status; }
        }
        #endregion
    }
}
