/*
 * Holds one feature line and writes it in a fixed order: Code string, offset-baseline index, point
 * count, each point, then the calculated offset. Read consumes the same order. The doublePrecision
 * flag sizes the offset as Double or Single and is also handed to each point, so writer and reader
 * must agree on it or every later field is misread. Errors on either side are rethrown as
 * VesperException with the FileIO reason.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace ObreRel.Data.Vesper {
    /// <summary>
    /// Class to hold VesperDumpCivil3DSinglePointFeatureline data
    /// </summary>
    public class DumpCivil3DSinglePointFeatureline {

        // LIST OF 3D FEATURELINE POINTS
        public IList<DumpCivil3DFeaturelinePoint> Points { get { return _points; } } // READ-ONLY PROPERTY

        // PRIVATE CLASS MEMBERS
        private readonly List<DumpCivil3DFeaturelinePoint> _points = new List<DumpCivil3DFeaturelinePoint>();

        // ATTRIB
        public Int32 OffsetBaselineIndex { get; set; }
        public String Code { get; set; }               // User1 value
        public Double CalculatedOffset { get; set; }   // Corridor calculated offset

        public DumpCivil3DSinglePointFeatureline() {
            Initialize();
        }


        private void Initialize() { }


        /// <summary>
        /// Only the point list is emptied. Code, OffsetBaselineIndex and CalculatedOffset keep
        /// their values, because Initialize sets nothing.
        /// </summary>
        public void Clear(Boolean initialize) {
            _points.Clear();

            if (initialize) {
                Initialize();
            }
        }


        public void Read(BinaryReader br) {
            Read(br, true);
        }


        public void Read(BinaryReader br, Boolean doublePrecision) {
            try {
                // ATTRIB
                Code = VesperFormat.ReadBinString(br);

                OffsetBaselineIndex = br.ReadInt32();

                // Points from the stream are appended after any already in the list; a zero or
                // negative count adds none.
                Int32 pointCount = br.ReadInt32();

                for(Int32 i = 0; i < pointCount; i++) {
                    DumpCivil3DFeaturelinePoint vsplp = new DumpCivil3DFeaturelinePoint();

                    vsplp.Read(br, doublePrecision);

                    _points.Add(vsplp);
                }

                if (doublePrecision) {
                    CalculatedOffset = br.ReadDouble();
                } else {
                    // In single precision the offset is read as four bytes and widened to Double,
                    // so it keeps only the Single value's digits.
                    CalculatedOffset = br.ReadSingle();
                }
            } catch(Exception ex) {
                throw new VesperException(String.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer), ex, VesperExceptionReason.FileIO);
            }
        }


        public void Write(BinaryWriter bw) {
            Write(bw, true);
        }


        public void Write(BinaryWriter bw, Boolean doublePrecision) {
            try {
                // ATTRIB
                VesperFormat.WriteBinString(bw, Code);

                bw.Write(OffsetBaselineIndex);
                bw.Write(_points.Count);

                for(Int32 i = 0; i < _points.Count; i++) {
                    _points[i].Write(bw, doublePrecision);
                }

                if (doublePrecision) {
                    bw.Write(CalculatedOffset);
                } else {
                    // The cast rounds to the nearest Single. For example, an offset of 1234567.89
                    // is stored as 1234567.875, because Singles near that size are spaced 0.125
                    // apart.
                    bw.Write((Single)CalculatedOffset);
                }
            } catch(Exception ex) {
                throw new VesperException(String.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer), ex, VesperExceptionReason.FileIO);
            }
        }

    }
}
