using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Per-face corridor surface data held as parallel lists, where index i in every list describes
    /// the same face; all lists must keep the same length or Write and AsString index out of range.
    /// </summary>
    public class VesperTagCivil3DCorridorSurfaceFaceData : VesperElement
    {
        #region Attributes

        readonly List<int> _offsets = new List<int>();
        readonly List<int> _appliedMaterialId = new List<int>();
        readonly List<bool> _isSpanMapped = new List<bool>();
        readonly List<string> _linkCodes = new List<string>();
        readonly List<double> _station = new List<double>();
        readonly List<string> _subAssemblyClassName = new List<string>();
        readonly List<string> _subAssemblyName = new List<string>();
        readonly List<GeoVector2D> _tiling = new List<GeoVector2D>();

        #endregion

        #region Properties

        /// <summary>
        /// Gets the type of element
        /// </summary>
        public override VesperElementType ElementType
        {
            get { return VesperElementType.TagCivil3DCorridorSurfaceFaceData; }
        }

        /// <summary>
        /// Elements version
        /// </summary>
        public override int ElementVersion
        {
            get { return 1; }
        }

        /// <summary>
        /// Identifies if this Element can be read via
        /// GetElementAt. Returns false when the element can only be read via
        /// Containers or Wrappers.
        /// </summary>
        public override bool AllowIndividualReading
        {
            get { return false; }
        }

        /// <summary>
        /// Identifies if this Element can be Selected from
        /// Vesper/Dialogs. This value return true or false depending if the
        /// derived element can be selected or not.
        /// </summary>
        public override bool AllowSelection
        {
            get { return false; }
        }

        ///<summary>
        /// The Link code for the given face
        /// </summary>
        public IList<string> LinkCodes
        {
            get { return _linkCodes; }
        }

        ///<summary>
        /// The Tiling for the given face
        /// </summary>
        public IList<GeoVector2D> Tiling
        {
            get { return _tiling; }
        }

        ///<summary>
        /// The Sub Assembly Name for the given face
        /// </summary>
        public IList<string> SubAssemblyName
        {
            get { return _subAssemblyName; }
        }

        ///<summary>
        /// The Sub Assembly Class Name for the given face
        /// </summary>
        public IList<string> SubAssemblyClassName
        {
            get { return _subAssemblyClassName; }
        }

        ///<summary>
        /// The Station for the given face
        /// </summary>
        public IList<double> Station
        {
            get { return _station; }
        }

        /// <summary>
        /// Index for materialinfo for the given face
        /// </summary>
        public IList<int> AppliedMaterialId
        {
            get { return _appliedMaterialId; }
        }

        /// <summary>
        /// Whether the given face is span mapped
        /// </summary>
        public IList<bool> IsSpanMapped
        {
            get { return _isSpanMapped; }
        }

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="VesperTagCivil3DCorridorSurfaceFaceData"/> class.
        /// </summary>
        public VesperTagCivil3DCorridorSurfaceFaceData()
        {
            Initialize();
        }

        #endregion

        void Initialize()
        {
        }

        #region IO File

        /// <summary>
        /// Reads the specified br.
        /// </summary>
        /// <param name="br">The br.</param>
        public override void Read(BinaryReader br)
        {
            Read(br, true);
        }

        /// <summary>
        /// Reads the specified br.
        /// </summary>
        /// <param name="br">The br.</param>
        /// <param name="doublePrecision">The double precision.</param>
        public override void Read(BinaryReader br, bool doublePrecision)
        {
            // All face lists are rebuilt on every read.
            _offsets.Clear();
            _linkCodes.Clear();
            _subAssemblyName.Clear();
            _subAssemblyClassName.Clear();
            _appliedMaterialId.Clear();
            _isSpanMapped.Clear();
            _station.Clear();
            _tiling.Clear();

            try
            {
                // Reading seeks to the element's stored FilePosition, so the stream must be
                // seekable and FilePosition set beforehand.
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);

                VesperFormat.ReadChunkLength(br, doublePrecision);

                // The face count is followed by one int offset per face, then the face records
                // themselves.
                var count = br.ReadInt32();
                for (var i = 0; i < count; i++)
                {
                    // The offsets are kept for AsString only; reading walks the records
                    // sequentially and never seeks to them.
                    _offsets.Add(br.ReadInt32());
                }

                if (doublePrecision)
                {
                    for (var i = 0; i < count; i++)
                    {
                        _linkCodes.Add(VesperFormat.ReadBinString(br));
                        _subAssemblyName.Add(VesperFormat.ReadBinString(br));
                        _subAssemblyClassName.Add(VesperFormat.ReadBinString(br));
                        _appliedMaterialId.Add(br.ReadInt32());
                        _isSpanMapped.Add(br.ReadBoolean());
                        _station.Add(br.ReadDouble());
                        // The two ReadDouble calls are evaluated left to right in C#, so the first
                        // is X and the second Y.
                        _tiling.Add(new GeoVector2D(br.ReadDouble(), br.ReadDouble()));
                    }
                }
                else
                {
                    for (var i = 0; i < count; i++)
                    {
                        _linkCodes.Add(VesperFormat.ReadBinString(br));
                        _subAssemblyName.Add(VesperFormat.ReadBinString(br));
                        _subAssemblyClassName.Add(VesperFormat.ReadBinString(br));
                        _appliedMaterialId.Add(br.ReadInt32());
                        _isSpanMapped.Add(br.ReadBoolean());
                        _station.Add(br.ReadSingle());
                        _tiling.Add(new GeoVector2D(br.ReadSingle(), br.ReadSingle()));
                    }
                }

                // Child elements follow the face records and are read in the same order Write
                // emits them.
                for (var i = 0; i < Elements.Count; i++)
                {
                    Elements[i].Read(br, doublePrecision);
                }
            }
            catch (Exception ex)
            {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"),
                                  ElementType), ex,
                    VesperExceptionReason.FileIO);
            }

            // IsRead is set only after a successful read; on failure the exception leaves it
            // unchanged.
            IsRead = true;
        }

        /// <summary>
        /// Writes the specified bw.
        /// </summary>
        /// <param name="bw">The bw.</param>
        public override void Write(BinaryWriter bw)
        {
            Write(bw, true);
        }

        /// <summary>
        /// Writes the specified bw.
        /// </summary>
        /// <param name="bw">The bw.</param>
        /// <param name="doublePrecision">if set to <c>true</c> [double precision].</param>
        public override void Write(BinaryWriter bw, bool doublePrecision)
        {
            _offsets.Clear();

            // Keeps -1 if WriteChunkHead throws, although FilePosition is then never assigned
            // because the exception propagates.
            var position = -1L;

            try
            {
                position = VesperFormat.WriteChunkHead(bw, doublePrecision);

                // The face count is taken from _linkCodes, so the other lists must hold at least
                // as many entries.
                bw.Write(_linkCodes.Count);

                // Remembers where the offset table starts so it can be patched once record
                // positions are known; the cast to int limits offsets to streams under 2 GB.
                var initialOffsetPosition = (int) bw.BaseStream.Position;
                for (var i = 0; i < _linkCodes.Count; i++)
                {
                    // Placeholder zeros reserve one 4-byte slot per face; for 3 faces that is 12
                    // bytes, backfilled below.
                    bw.Write(0);
                }

                if (doublePrecision)
                {
                    for (var i = 0; i < _linkCodes.Count; i++)
                    {
                        // Each offset is the absolute stream position at which that face's record
                        // begins.
                        _offsets.Add((int)bw.BaseStream.Position);
                        VesperFormat.WriteBinString(bw, _linkCodes[i]);
                        VesperFormat.WriteBinString(bw, _subAssemblyName[i]);
                        VesperFormat.WriteBinString(bw, _subAssemblyClassName[i]);
                        bw.Write(_appliedMaterialId[i]);
                        bw.Write(_isSpanMapped[i]);
                        bw.Write(_station[i]);
                        bw.Write(_tiling[i].X);
                        bw.Write(_tiling[i].Y);
                    }
                }
                else
                {
                    for (var i = 0; i < _linkCodes.Count; i++)
                    {
                        _offsets.Add((int)bw.BaseStream.Position);
                        VesperFormat.WriteBinString(bw, _linkCodes[i]);
                        VesperFormat.WriteBinString(bw, _subAssemblyName[i]);
                        VesperFormat.WriteBinString(bw, _subAssemblyClassName[i]);
                        bw.Write(_appliedMaterialId[i]);
                        bw.Write(_isSpanMapped[i]);
                        // Single precision narrows station and tiling to float, losing precision
                        // beyond about seven significant digits.
                        bw.Write((float)_station[i]);
                        bw.Write((float)_tiling[i].X);
                        bw.Write((float)_tiling[i].Y);
                    }
                }

                var writePosition = (int) bw.BaseStream.Position;

                // Jumps back to overwrite the placeholder zeros with the real offsets, which
                // requires a seekable stream.
                bw.Seek(initialOffsetPosition, SeekOrigin.Begin);

                for (var i = 0; i < _offsets.Count; i++)
                {
                    bw.Write(_offsets[i]);
                }

                // Returns to the end of the face records so child elements are appended after them
                // instead of overwriting them.
                bw.Seek(writePosition, SeekOrigin.Begin);

                for (var i = 0; i < Elements.Count; i++)
                {
                    Elements[i].Write(bw, doublePrecision);
                }

                // The chunk length is finalized last, after children, so it covers the entire
                // element.
                VesperFormat.WriteChunkLength(bw, doublePrecision, position);
            }
            catch (Exception ex)
            {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"),
                                  ElementType), ex,
                    VesperExceptionReason.FileIO);
            }

            IsWritten = true;
            // FilePosition is updated only after a successful write, so Read can later seek back
            // to this chunk.
            FilePosition = position;
        }

        #endregion

        #region Clear

        /// <summary>
        /// Clears all internal data to a final state. If initialize is true, upon finishing, 
        /// Elements are reinitialized to their startup state. 
        /// </summary>
        public override void Clear(bool initialize, bool removeElements)
        {
            _tiling.Clear();
            _linkCodes.Clear();
            _offsets.Clear();
            _subAssemblyName.Clear();
            _subAssemblyClassName.Clear();
            _station.Clear();
            _appliedMaterialId.Clear();
            _isSpanMapped.Clear();

            // Local lists are cleared before the base clear so no face data survives even when
            // elements are kept.
            base.Clear(initialize, removeElements);

            if (initialize)
            {
                Initialize();
            }
        }

        #endregion

        #region Utilities

        /// <summary>
        /// To String method that returns a string containing this
        /// element's current state.
        /// </summary>
        public override string AsString()
        {
            var buffer = new StringBuilder();

            buffer.Append(base.AsString());

            buffer.AppendFormat(CultureInfo.CurrentCulture, "Total Face Data Count : {0}\n\n", _linkCodes.Count);

            for (var i = 0; i < _linkCodes.Count; i++)
            {
                // _offsets is filled only by a prior Read or Write; faces without a known offset
                // show "-" instead.
                buffer.AppendFormat(CultureInfo.CurrentCulture, "[{0}] {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}\n", i,
                                    i < _offsets.Count ? _offsets[i] : "-", _appliedMaterialId[i], _tiling[i].X, _tiling[i].Y, _isSpanMapped[i],
                                    _station[i], _subAssemblyName[i], _subAssemblyClassName[i], _linkCodes[i]);
            }

            return buffer.ToString();
        }

        #endregion
    }
}
