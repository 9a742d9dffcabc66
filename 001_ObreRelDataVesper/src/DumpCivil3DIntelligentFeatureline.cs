using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Represents a Dump Civil 3D Intelligent Featureline
    /// </summary>
    public class DumpCivil3DIntelligentFeatureline
    {
        #region Attributes
        /// <summary>
        /// Clear empties this list; Reads append to it.
        /// </summary>
        readonly List<DumpCivil3DIntelligentFeaturelineSegment> _segments = new List<DumpCivil3DIntelligentFeaturelineSegment>();
        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the offset baseline index.
        /// </summary>
        /// <value>The offset baseline index.</value>
        public int OffsetBaselineIndex { get; set; }

        /// <summary>
        /// Gets or sets the code.
        /// </summary>
        /// <value>The code.</value>
        public string Code { get; set; }

        /// <summary>
        /// Gets or sets the first point offset to base line.
        /// </summary>
        /// <value>The first point offset to base line.</value>
        public double FirstPointOffsetToBaseLine { get; set; }

        /// <summary>
        /// Gets the segments.
        /// </summary>
        /// <value>The segments.</value>
        public IList<DumpCivil3DIntelligentFeaturelineSegment> Segments
        {
            get { return _segments; }
        }

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="DumpCivil3DIntelligentFeatureline"/> class.
        /// </summary>
        public DumpCivil3DIntelligentFeatureline()
        {
            Initialize();
        }

        #endregion

        private void Initialize()
        {
        }

        /// <summary>
        /// Clears the specified initialize.
        /// </summary>
        /// <param name="initialize">if set to <c>true</c> [initialize].</param>
        public void Clear(bool initialize)
        {
            _segments.Clear();
            if (initialize)
            {
                Initialize();
            }
        }

        #region File IO

        /// <summary>
        /// Reads the specified br.
        /// </summary>
        /// <param name="br">The br.</param>
        public void Read(BinaryReader br)
        {
            Read(br, true);
        }

        /// <summary>
        /// Reads the specified br.
        /// </summary>
        /// <param name="br">The br.</param>
        /// <param name="doublePrecision">The double precision.</param>
        public void Read(BinaryReader br, bool doublePrecision)
        {
            try
            {
                // The layout is Code, OffsetBaselineIndex, segments, then
                // FirstPointOffsetToBaseLine; Write must follow the same order.
                Code = VesperFormat.ReadBinString(br);

                OffsetBaselineIndex = br.ReadInt32();

                var count = br.ReadInt32();
                for (var i = 0; i < count; i++)
                {
                    var cIFS = new DumpCivil3DIntelligentFeaturelineSegment();
                    cIFS.Read(br, doublePrecision);
                    _segments.Add(cIFS);
                }

                // This offset is 8 bytes in double precision and 4 in single, and the flag must
                // match the one used when writing.
                if (doublePrecision)
                {
                    FirstPointOffsetToBaseLine = br.ReadDouble();
                }
                else
                {
                    FirstPointOffsetToBaseLine = br.ReadSingle();
                }
            }
            catch (Exception ex)
            {
                // Errors are reported under the DumpCivil3DContainer element type, like the other
                // dump records.
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"),
                                  VesperElementType.DumpCivil3DContainer), ex,
                    VesperExceptionReason.FileIO);
            }
        }

        /// <summary>
        /// Writes the specified bw.
        /// </summary>
        /// <param name="bw">The bw.</param>
        public void Write(BinaryWriter bw)
        {
            Write(bw, true);
        }

        /// <summary>
        /// Writes the specified bw.
        /// </summary>
        /// <param name="bw">The bw.</param>
        /// <param name="doublePrecision">The double precision.</param>
        public void Write(BinaryWriter bw, bool doublePrecision)
        {
            try
            {
                VesperFormat.WriteBinString(bw, Code);

                bw.Write(OffsetBaselineIndex);

                bw.Write(_segments.Count);
                foreach (var ifs in _segments)
                {
                    ifs.Write(bw, doublePrecision);
                }

                if (doublePrecision)
                {
                    bw.Write(FirstPointOffsetToBaseLine);
                }
                else
                {
                    // Narrowing to float keeps only about seven significant digits of the offset.
                    bw.Write((float) FirstPointOffsetToBaseLine);
                }
            }
            catch (Exception ex)
            {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"),
                                  VesperElementType.DumpCivil3DContainer), ex,
                    VesperExceptionReason.FileIO);
            }
        }

        #endregion
    }
}
