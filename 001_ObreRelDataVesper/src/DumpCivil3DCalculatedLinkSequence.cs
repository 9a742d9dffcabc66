/*
 * Holds one calculated link sequence and moves it to and from a binary stream. It stores the first
 * and last names, the link closest to the baseline, four counters, five flags, the link names, the
 * points and a length. Write lays the fields out in a fixed order and Read consumes them in that
 * same order, so a field added to one must go in at the same position in the other. The
 * doublePrecision flag is passed down to each point and chooses 8-byte or 4-byte floating values,
 * so a stream must be read with the flag it was written with.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper {
    public class DumpCivil3DCalculatedLinkSequence {
        public IList<string> Links {
            get { return _links; }
        }

        public IList<DumpCivil3DCalculatedPoint> PointsOnly {
            get { return _pointsOnly; }
        }

        public string First { get; set; }

        public string Last { get; set; }

        public string LinkClosestToBaseline { get; set; }

        public int NumVerticalLinks { get; set; }

        public int OnSide { get; set; }

        public int Order { get; set; }

        public int Convexity { get; set; }

        public bool IsCircular { get; set; }

        public bool ContainedOpposingLinks { get; set; }

        public bool ContainsOpposingLinks { get; set; }

        public bool HasInverseOrder { get; set; }

        public bool IsSingle { get; set; }

        public double Length { get; set; }

        /// <summary>
        /// Both lists are created once and returned by reference through Links and PointsOnly, so
        /// callers fill and empty the same instances that Read and Write use.
        /// </summary>
        private readonly List<string> _links = new List<string>();
        private readonly List<DumpCivil3DCalculatedPoint> _pointsOnly = new List<DumpCivil3DCalculatedPoint>();

        #region INITIALIZATION

        public DumpCivil3DCalculatedLinkSequence() { Initialize(); }

        private void Initialize() { }

        /// <summary>
        /// Empties only the two lists; the string, counter and flag properties keep their values.
        /// </summary>
        public void Clear(bool initialize) {
            _links.Clear();
            _pointsOnly.Clear();

            if (initialize) { Initialize(); }
        }

        #endregion

        #region READ/WRITE

        /// <summary>
        /// Defaults to double precision, the same default the one-argument Write uses.
        /// </summary>
        public void Read(BinaryReader br) {
            Read(br, true);
        }

        /// <summary>
        /// Read appends to the lists without emptying them, so reusing an instance needs Clear
        /// first, or old entries stay in front of the new ones.
        /// </summary>
        public void Read(BinaryReader br, bool doublePrecision) {
            try {
                First = VesperFormat.ReadBinString(br);
                Last = VesperFormat.ReadBinString(br);
                LinkClosestToBaseline = VesperFormat.ReadBinString(br);
                NumVerticalLinks = br.ReadInt32();
                OnSide = br.ReadInt32();
                Order = br.ReadInt32();
                Convexity = br.ReadInt32();
                IsCircular = br.ReadBoolean();
                ContainedOpposingLinks = br.ReadBoolean();
                ContainsOpposingLinks = br.ReadBoolean();
                HasInverseOrder = br.ReadBoolean();
                IsSingle = br.ReadBoolean();

                // A count of zero skips the loop; a name written as null or empty reads back as an
                // empty string.
                int numLinks =  br.ReadInt32();
                for (int i = 0; i < numLinks; i++) {
                    _links.Add(VesperFormat.ReadBinString(br));
                }

                int numPoints = br.ReadInt32();
                for (int i = 0; i < numPoints; i++) {
                    DumpCivil3DCalculatedPoint point = new DumpCivil3DCalculatedPoint();
                    point.Read(br, doublePrecision);
                    _pointsOnly.Add(point);
                }

                if (doublePrecision) {
                    Length = br.ReadDouble();
                }
                else {
                    Length = br.ReadSingle();
                }
            }
            catch (Exception ex) {
                // Any failure, including a stream that ends early, is wrapped in a VesperException
                // with reason FileIO and the original as inner exception; the message names the
                // DumpCivil3DContainer element type, not this class.
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"),
                        VesperElementType.DumpCivil3DContainer), ex, VesperExceptionReason.FileIO);
            }
        }

        public void Write(BinaryWriter bw) {
            Write(bw, true);
        }

        public void Write(BinaryWriter bw, bool doublePrecision) {
            try {
                VesperFormat.WriteBinString(bw, First);
                VesperFormat.WriteBinString(bw, Last);
                VesperFormat.WriteBinString(bw, LinkClosestToBaseline);
                bw.Write(NumVerticalLinks);
                bw.Write(OnSide);
                bw.Write(Order);
                bw.Write(Convexity);
                bw.Write(IsCircular);
                bw.Write(ContainedOpposingLinks);
                bw.Write(ContainsOpposingLinks);
                bw.Write(HasInverseOrder);
                bw.Write(IsSingle);

                bw.Write(_links.Count);
                foreach (string name in _links) {
                    VesperFormat.WriteBinString(bw, name);
                }

                bw.Write(_pointsOnly.Count);
                foreach (var point in _pointsOnly) {
                    point.Write(bw, doublePrecision);
                }

                if (doublePrecision) {
                    bw.Write(Length);
                }
                else {
                    // In single precision Length is narrowed to float, so a length of 1234567.891
                    // reads back as 1234567.875.
                    bw.Write((float)Length);
                }
            }
            catch (Exception ex) {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"),
                        VesperElementType.DumpCivil3DContainer), ex, VesperExceptionReason.FileIO);
            }
        }

        #endregion
    }
}
