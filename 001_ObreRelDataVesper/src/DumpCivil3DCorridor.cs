/*
 * Holds one corridor's index, names, description and handle along with its baselines, and writes
 * or reads them as one block in a fixed order. That order is the index, four length-prefixed
 * strings, a baseline count, then each baseline in turn. The corridor's own fields do not use
 * doublePrecision, but the flag is handed to every baseline, so the whole corridor tree shares one
 * precision.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace ObreRel.Data.Vesper {
    public class DumpCivil3DCorridor {
        public IList<DumpCivil3DCorridorBaseline> Baselines {
            get { return _baselines; }
        }

        public int Index { get; set; }

        public string Name { get; set; }

        public string DisplayName { get; set; }

        public string Description { get; set; }

        public string UniqueHandle { get; set; }

        private readonly List<DumpCivil3DCorridorBaseline> _baselines = new List<DumpCivil3DCorridorBaseline>();

        #region INITIALIZATION

        public DumpCivil3DCorridor() { Initialize(); }

        private void Initialize() { }

        /// <summary>
        /// Empties each baseline's own lists before dropping the baselines and passes initialize
        /// through; Index and the strings keep their values.
        /// </summary>
        public void Clear(bool initialize) {
            for (int i = 0; i < _baselines.Count; i++) {
                _baselines[i].Clear(initialize);
            }
            _baselines.Clear();

            if (initialize) { Initialize(); }
        }

        #endregion

        #region READ/WRITE

        public void Read(BinaryReader br) {
            Read(br, true);
        }

        /// <summary>
        /// New baselines are appended after any already present, so call Clear before reusing an
        /// instance.
        /// </summary>
        public void Read(BinaryReader br, bool doublePrecision) {
            try {
                Index = br.ReadInt32();
                Name = VesperFormat.ReadBinString(br);
                DisplayName = VesperFormat.ReadBinString(br);
                Description = VesperFormat.ReadBinString(br);
                UniqueHandle = VesperFormat.ReadBinString(br);

                int numBaselines = br.ReadInt32();
                for (int i = 0; i < numBaselines; i++) {
                    DumpCivil3DCorridorBaseline baseline = new DumpCivil3DCorridorBaseline();
                    baseline.Read(br, doublePrecision);
                    _baselines.Add(baseline);
                }
            }
            catch (Exception ex) {
                // A failure inside a nested baseline is already a VesperException and is wrapped
                // again here, so the outer exception holds the inner one as its cause.
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"),
                        VesperElementType.DumpCivil3DContainer),
                    ex, VesperExceptionReason.FileIO);
            }
        }

        public void Write(BinaryWriter bw) {
            Write(bw, true);
        }

        public void Write(BinaryWriter bw, bool doublePrecision) {
            try {
                bw.Write(Index);
                VesperFormat.WriteBinString(bw, Name);
                VesperFormat.WriteBinString(bw, DisplayName);
                VesperFormat.WriteBinString(bw, Description);
                VesperFormat.WriteBinString(bw, UniqueHandle);

                // The count goes out before the baselines so Read knows how many to create; it
                // must equal the number of Write calls that follow.
                bw.Write(_baselines.Count);
                for (int i = 0; i < _baselines.Count; i++) {
                    _baselines[i].Write(bw, doublePrecision);
                }
            }
            catch (Exception ex) {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"),
                        VesperElementType.DumpCivil3DContainer),
                    ex, VesperExceptionReason.FileIO);
            }
        }

        #endregion
    }
}
