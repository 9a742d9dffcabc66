/*
 * Holds an ordered list of feature-line points and serializes it as an Int32 count followed by
 * each point's own record. The doublePrecision flag is passed through to every point. Any failure
 * while reading or writing is rethrown as a VesperException with the FileIO reason, carrying the
 * original exception.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace ObreRel.Data.Vesper {
    /// <summary>
    /// Class to hold VesperDumpCivil3DIntelligentFeaturelineSegment data
    /// </summary>
    public class DumpCivil3DIntelligentFeaturelineSegment {

        // LIST OF 3D FEATURELINE POINTS
        public IList<DumpCivil3DFeaturelinePoint> Points { get { return _points; } } // READ-ONLY PROPERTY

        // PRIVATE CLASS MEMBERS
        private readonly List<DumpCivil3DFeaturelinePoint> _points = new List<DumpCivil3DFeaturelinePoint>();

        public DumpCivil3DIntelligentFeaturelineSegment() {
            Initialize();
        }


        private void Initialize() { }


        /// <summary>
        /// Only the point list is emptied; Initialize does nothing, so the initialize flag has no
        /// effect on the result.
        /// </summary>
        public void Clear(Boolean initialize) {
            _points.Clear();

            if(initialize) {
                Initialize();
            }
        }


        /// <summary>
        /// Uses double precision, the same default as the one-argument Write, so data written and
        /// read through the short overloads lines up.
        /// </summary>
        public void Read(BinaryReader br) {
            Read(br, true);
        }


        public void Read(BinaryReader br, Boolean doublePrecision) {
            try {
                // The count is taken from the stream unchecked: zero or a negative value adds no
                // points. New points are appended after any already held, so Clear must run first
                // to replace the contents.
                Int32 pointCount = br.ReadInt32();

                for(Int32 i = 0; i < pointCount; i++) {
                    DumpCivil3DFeaturelinePoint vsplp = new DumpCivil3DFeaturelinePoint();

                    vsplp.Read(br, doublePrecision);

                    _points.Add(vsplp);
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
                // The count goes first so that Read knows how many point records follow.
                bw.Write(_points.Count);

                for(Int32 i = 0; i < _points.Count; i++) {
                    _points[i].Write(bw, doublePrecision);
                }
            } catch(Exception ex) {
                throw new VesperException(String.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer), ex, VesperExceptionReason.FileIO);
            }
        }

    }
}
