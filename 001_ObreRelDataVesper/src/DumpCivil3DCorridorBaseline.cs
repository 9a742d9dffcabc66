/*
 * Holds one corridor baseline and its contents. These are the alignment and profile handles,
 * sampled coordinates and directions, assembly handles, sorted stations, feature lines, start and
 * end stations, and regions. Write and Read walk them in one fixed order, with an Int32 count
 * before each list. Both pass the doublePrecision flag down to every vector, station, feature line
 * and region, so the whole block uses 8-byte or 4-byte floating values. Feature lines and regions
 * serialize themselves inside this block, so a change in their layout shifts everything after
 * them.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper {
    public class DumpCivil3DCorridorBaseline {
        public int Index { get; set; }

        public IList<DumpCivil3DCorridorBaselineRegion> Regions {
            get { return _regions; }
        }

        public IList<GeoVector3D> Coordinates {
            get { return _coordinates; }
        }

        public IList<double> SortedStations {
            get { return _sortedStations; }
        }

        public IList<GeoVector3D> Directions {
            get { return _directions; }
        }

        public IList<string> AssemblyHandles {
            get { return _assemblyHandles; }
        }

        public IList<DumpCivil3DFeatureline> FeatureLines {
            get { return _featureLines; }
        }

        public double StartStation { get; set; }

        public double EndStation { get; set; }

        public string AlignmentHandle { get; set; }

        public string ProfileHandle { get; set; }

        /// <summary>
        /// All six lists are created once and exposed by reference through the IList properties;
        /// Clear empties them in place and does not replace them.
        /// </summary>
        private readonly List<string> _assemblyHandles = new List<string>();
        private readonly List<GeoVector3D> _coordinates = new List<GeoVector3D>();
        private readonly List<GeoVector3D> _directions = new List<GeoVector3D>();
        private readonly List<DumpCivil3DCorridorBaselineRegion> _regions = new List<DumpCivil3DCorridorBaselineRegion>();
        private readonly List<double> _sortedStations = new List<double>();
        private readonly List<DumpCivil3DFeatureline> _featureLines = new List<DumpCivil3DFeatureline>();

        #region INITIALIZATION

        public DumpCivil3DCorridorBaseline() { Initialize(); }

        private void Initialize() { }

        /// <summary>
        /// Clears children before their lists so nested collections are emptied too. Assembly
        /// handles are cleared here as well, so a later Read starts from an empty list.
        /// </summary>
        public void Clear(bool initialize) {
            foreach (var featureLine in _featureLines) {
                featureLine.Clear(initialize);
            }
            _featureLines.Clear();

            foreach (var region in _regions) {
                region.Clear(initialize);
            }
            _regions.Clear();

            _coordinates.Clear();
            _sortedStations.Clear();
            _directions.Clear();
            _assemblyHandles.Clear();

            if (initialize) { Initialize(); }
        }

        #endregion

        #region READ/WRITE

        public void Read(BinaryReader br) {
            Read(br, true);
        }

        /// <summary>
        /// Lists are appended to, not replaced, so a second Read without Clear puts the new entries
        /// after the old ones.
        /// </summary>
        public void Read(BinaryReader br, bool doublePrecision) {
            try {
                Index = br.ReadInt32();
                AlignmentHandle = VesperFormat.ReadBinString(br);
                ProfileHandle = VesperFormat.ReadBinString(br);

                // Coordinates and directions carry separate counts, so nothing here ties them to
                // the same length; each vector takes 24 bytes in double precision and 12 in
                // single.
                int numPoints = br.ReadInt32();
                VesperFormat.Read(br, _coordinates, numPoints, doublePrecision);

                numPoints = br.ReadInt32();
                VesperFormat.Read(br, _directions, numPoints, doublePrecision);

                int numHandles = br.ReadInt32();
                for (int i = 0; i < numHandles; i++) {
                    _assemblyHandles.Add(VesperFormat.ReadBinString(br));
                }

                // Stations are stored as bare values in the order they were written; Read neither
                // sorts them nor checks their order.
                numPoints = br.ReadInt32();
                if (doublePrecision) {
                    for (int i = 0; i < numPoints; i++) {
                        _sortedStations.Add(br.ReadDouble());
                    }
                }
                else {
                    for (int i = 0; i < numPoints; i++) {
                        _sortedStations.Add(br.ReadSingle());
                    }
                }

                // Each feature line reads its own block, and every later field in this baseline
                // depends on it consuming exactly the bytes its Write produced.
                int numFeaturelines = br.ReadInt32();
                for (int i = 0; i < numFeaturelines; i++) {
                    DumpCivil3DFeatureline featureline = new DumpCivil3DFeatureline();
                    featureline.Read(br, doublePrecision);
                    _featureLines.Add(featureline);
                }

                // Start and end stations sit after the feature lines, not with the handles at the
                // top; Write keeps them in the same position.
                if (doublePrecision) {
                    StartStation = br.ReadDouble();
                    EndStation = br.ReadDouble();
                }
                else {
                    StartStation = br.ReadSingle();
                    EndStation = br.ReadSingle();
                }

                // Regions are the last part of the baseline block, so whatever follows in the
                // stream begins right after the last region.
                int numRegions = br.ReadInt32();
                for (int i = 0; i < numRegions; i++) {
                    DumpCivil3DCorridorBaselineRegion region = new DumpCivil3DCorridorBaselineRegion();
                    region.Read(br, doublePrecision);
                    _regions.Add(region);
                }
            }
            catch (Exception ex) {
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
                VesperFormat.WriteBinString(bw, AlignmentHandle);
                VesperFormat.WriteBinString(bw, ProfileHandle);

                // Each count is written directly before its items because VesperFormat.Write emits
                // only the items, not a count.
                bw.Write(_coordinates.Count);
                VesperFormat.Write(bw, _coordinates, doublePrecision);

                bw.Write(_directions.Count);
                VesperFormat.Write(bw, _directions, doublePrecision);

                bw.Write(_assemblyHandles.Count);
                foreach (string handle in _assemblyHandles) {
                    VesperFormat.WriteBinString(bw, handle);
                }

                bw.Write(_sortedStations.Count);
                if (doublePrecision) {
                    foreach (var station in _sortedStations) {
                        bw.Write(station);
                    }
                }
                else {
                    // Single precision narrows each station to float, so a station of 12345.678
                    // reads back as 12345.677734375.
                    foreach (var station in _sortedStations) {
                        bw.Write((float)station);
                    }
                }

                bw.Write(_featureLines.Count);
                foreach (var featureLine in _featureLines) {
                    featureLine.Write(bw, doublePrecision);
                }


                // Must stay after the feature lines and before the region count, mirroring Read.
                if (doublePrecision) {
                    bw.Write(StartStation);
                    bw.Write(EndStation);
                }
                else {
                    bw.Write((float)StartStation);
                    bw.Write((float)EndStation);
                }

                bw.Write(_regions.Count);
                for (int i = 0; i < _regions.Count; i++) {
                    _regions[i].Write(bw, doublePrecision);
                }
            }
            catch (Exception ex) {
                // Also wraps failures from nested feature lines and regions, tagged with the
                // DumpCivil3DContainer element type and reason FileIO.
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"),
                        VesperElementType.DumpCivil3DContainer),
                    ex, VesperExceptionReason.FileIO);
            }
        }

        #endregion
    }
}
