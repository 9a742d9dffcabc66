using System;
using System.Collections.Generic;
using System.IO;
using System.Globalization;

namespace ObreRel.Data.Vesper {
    /// <summary>
    /// DumpCivil3DSubAssemblyLink has properties and methods for streaming data about corridor drawings
    /// links. A link is bounded by points. 
    /// </summary>
    public class DumpCivil3DSubAssemblyLink {
        #region Private Fields
        private readonly List<string> _codes =
            new List<string>();
        private readonly List<DumpCivil3DSubAssemblyPoint> _points =
            new List<DumpCivil3DSubAssemblyPoint>();
        #endregion

        #region Ctor
        /// <summary>
        /// Public, parameterless constructor
        /// </summary>
        public DumpCivil3DSubAssemblyLink() {
            Initialize();
        }
        #endregion

        #region Handlers
        /// <summary>
        /// Initializes the element instance.
        /// </summary>
        private void Initialize() {
        }

        /// <summary>
        /// Clears data members and removes references.
        /// </summary>
        /// <param name="initialize">Indicates whether the container is to be initialized as well as the element</param>
        public void Clear(bool initialize) {
            // Each point is cleared before the list is dropped, so any data it holds is released
            // even if a caller still holds the point.
            for (int i = 0; i < _points.Count; i++) {
                _points[i].Clear(initialize);
            }
            _points.Clear();
            _codes.Clear();
            if (initialize) Initialize();
        }

        /// <summary>
        /// Read the element from the BinaryReader instance.
        /// </summary>
        /// <param name="br">Instance of BinaryReader to read from.</param>
        public void Read(BinaryReader br) {
            // Default to double precision.
            Read(br, true);
        }

        /// <summary>
        /// Read the element from the BinaryReader instance, using the specified
        /// precision flags to stream the floating point fields.
        /// </summary>
        /// <param name="br">Instance of BinaryReader to read from.</param>
        /// <param name="doublePrecision">Stream double precision floating point values when
        /// set to true, stream single precision floating point values otherwise.</param>
        public void Read(BinaryReader br, bool doublePrecision) {
            // This has no chunk head or seek. Fields are read from the current stream position, so
            // the caller must position the reader and the field order must match Write.
            try {
                Index = br.ReadInt32();
                IsHidden = br.ReadBoolean();
                // Codes and points are appended to the existing lists, so Clear must be called
                // before reading again.
                int count = br.ReadInt32();
                for (int i = 0; i < count; i++) {
                    _codes.Add(VesperFormat.ReadBinString(br));
                }
                count = br.ReadInt32();
                for (int i = 0; i < count; i++) {
                    DumpCivil3DSubAssemblyPoint point = new DumpCivil3DSubAssemblyPoint();
                    point.Read(br, doublePrecision);
                    _points.Add(point);
                }
            }
            catch (Exception ex) {
                // Failures are reported under the DumpCivil3DContainer element type because this
                // link is not itself a VesperElement.
                throw new VesperException(
                    string.Format (CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer),
                    ex, VesperExceptionReason.FileIO);
            }
        }

        /// <summary>
        /// Write the element to the BinaryWriter instance.
        /// </summary>
        /// <param name="bw">Instance of BinaryWriter to write to.</param>
        public void Write(BinaryWriter bw) {
            // Default to double precision.
            Write(bw, true);
        }

        /// <summary>
        /// Write the element to the BinaryWriter instance, using the specified
        /// precision flags to stream the floating point fields.
        /// </summary>
        /// <param name="bw">Instance of BinaryWriter to write to.</param>
        /// <param name="doublePrecision">Stream double precision floating point values when
        /// set to true, stream single precision floating point values otherwise.</param>
        public void Write(BinaryWriter bw, bool doublePrecision) {
            try {
                bw.Write(Index);
                bw.Write(IsHidden);
                // The layout is: Index, IsHidden as one byte, the code count followed by the
                // codes, then the point count followed by the points.
                bw.Write(_codes.Count);
                foreach (string code in _codes) {
                    VesperFormat.WriteBinString(bw, code);
                }
                bw.Write (_points.Count);
                foreach (DumpCivil3DSubAssemblyPoint point in _points) {
                    point.Write (bw, doublePrecision);
                }
            }
            catch (Exception ex) {
                throw new VesperException(
                    string.Format (CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer),
                    ex, VesperExceptionReason.FileIO);
            }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets or sets index order on the cumulative link list.
        /// Used to reconstruct corridor drawing's own indexing order.
        /// </summary>
        public int Index { get; set; }

        /// <summary>
        /// Gets or set whether link is geometrically hidden.
        /// </summary>
        public bool IsHidden { get; set; }

        /// <summary>
        /// Gets codes associated with this link.
        /// </summary>
        public IList<string> Codes {
            get { return _codes; }
        }

        /// <summary>
        /// Gets points in this link.
        /// </summary>
        public IList<DumpCivil3DSubAssemblyPoint> Points {
            get { return _points; }
        }
        #endregion
    }
}
