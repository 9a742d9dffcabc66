/*
 * Holds the serialized data of one corridor baseline region: its index, two handle strings, two
 * station lists, start and end stations, offset baselines, applied assemblies, and feature lines,
 * some of them grouped by a string key. Read and Write move these through a BinaryReader or
 * BinaryWriter in one fixed order, and each nested object reads or writes itself with the same
 * doublePrecision flag. The flag picks 8-byte doubles or 4-byte floats for station values. Nothing
 * in the stream records the flag, so a stream must be read with the value it was written with.
 * Clear empties each child object and then every collection.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// This class is a bucket for low level mesh components of a corridor baseline region in Civil 3D.
    /// </summary>
    public class DumpCivil3DCorridorBaselineRegion
    {
        #region Fields
        /// <summary>
        /// Written as an int count followed by the values. On a single-precision read each float is
        /// widened back to double.
        /// </summary>
        private readonly List<double> _additionalStations = new List<double>();
        private readonly List<DumpCivil3DCorridorAppliedAssembly> _appliedAssemblies = new List<DumpCivil3DCorridorAppliedAssembly>();
        private readonly List<DumpCivil3DIntelligentFeatureline> _intelligentFeatureLines = new List<DumpCivil3DIntelligentFeatureline>();
        /// <summary>
        /// Each key is the string read just before its lines. Read only adds a key whose line count
        /// is nonzero, so a key written with an empty list is gone after a round trip.
        /// </summary>
        private readonly Dictionary<string, IList<DumpCivil3DIntelligentFeatureline>> _lateralIntelligentFeatureLines = new Dictionary<string, IList<DumpCivil3DIntelligentFeatureline>>();
        private readonly Dictionary<string, IList<DumpCivil3DSinglePointFeatureline>> _lateralSinglePointFeatureLines = new Dictionary<string, IList<DumpCivil3DSinglePointFeatureline>>();
        private readonly List<DumpCivil3DCorridorOffsetBaseline> _offsetBaselines = new List<DumpCivil3DCorridorOffsetBaseline>();
        private readonly List<DumpCivil3DSinglePointFeatureline> _singlePointFeatureLines = new List<DumpCivil3DSinglePointFeatureline>();
        /// <summary>
        /// Nothing in this class sorts these values. Read and Write keep them in the order they
        /// arrive.
        /// </summary>
        private readonly List<double> _sortedStations = new List<double>();
        #endregion Fields

        #region Constructors
        /// <summary>
        /// The default constructor.
        /// </summary>
        public DumpCivil3DCorridorBaselineRegion()
        {
            // Initialize has an empty body, so a new region starts with every collection empty,
            // Index and both stations at 0, and both handles null.
            Initialize();
        }
        #endregion Constructors

        #region Interface

        /// <summary>
        /// Index number of this region.
        /// </summary>
        public int Index { get; set; }

        /// <summary>
        /// Offset baselines or sub baselines.
        /// </summary>
        public IList<DumpCivil3DCorridorOffsetBaseline> OffsetBaselines
        {
            // The getter hands out the live list rather than a copy, so items a caller adds here
            // are what Write later serializes.
            get { return _offsetBaselines; }
        }

        /// <summary>
        /// Applied assemblies in region.
        /// </summary>
        public IList<DumpCivil3DCorridorAppliedAssembly> AppliedAssemblies
        {
            get { return _appliedAssemblies; }
        }

        /// <summary>
        /// Collection of intelligent feature lines.
        /// </summary>
        public List<DumpCivil3DIntelligentFeatureline> IntelligentFeatureLines
        {
            get { return _intelligentFeatureLines; }
        }

        /// <summary>
        /// Lateral extrapolation intelligent feature lines.
        /// </summary>
        public Dictionary<string, IList<DumpCivil3DIntelligentFeatureline>> LateralIntelligentFeatureLines
        {
            // Exposed as the live dictionary, so callers add their keyed groups straight into the
            // data that Write emits.
            get { return _lateralIntelligentFeatureLines; }
        }

        /// <summary>
        /// Collection of singlepoint feature lines.
        /// </summary>
        public List<DumpCivil3DSinglePointFeatureline> SinglePointFeatureLines
        {
            get { return _singlePointFeatureLines; }
        }

        /// <summary>
        /// Lateral extrapolation singlepoint feature lines.
        /// </summary>
        public Dictionary<string, IList<DumpCivil3DSinglePointFeatureline>> LateralSinglePointFeatureLines
        {
            get { return _lateralSinglePointFeatureLines; }
        }

        /// <summary>
        /// Sorted stations of the region.
        /// </summary>
        public IList<double> SortedStations
        {
            get { return _sortedStations; }
        }

        /// <summary>
        /// Additional stations read from corridor paramters and region definition.
        /// </summary>
        public IList<double> AdditionalStations
        {
            get { return _additionalStations; }
        }

        /// <summary>
        /// Start station of region.
        /// </summary>
        public double StartStation { get; set; }

        /// <summary>
        /// End station of region.
        /// </summary>
        public double EndStation { get; set; }

        /// <summary>
        /// Object ID of assembly owning this region.
        /// </summary>
        public string AssemblyHandle { get; set; }

        /// <summary>
        /// Object ID of parent corridor.
        /// </summary>
        public string CorridorHandle { get; set; }
        #endregion Interface

        #region Methods

        /// <summary>
        /// Clear(true) also calls this, so a re-initialized region ends up in the same state as a
        /// new one.
        /// </summary>
        private void Initialize()
        {}

        /// <summary>
        /// Clears all memory associated within this element and optionally any sub-elements and re-initializes it.
        /// </summary>
        /// <param name="initialize">Re-initialize the element?</param>
        public void Clear(bool initialize)
        {
            // Each child is cleared, passing the same flag, before the list drops its references
            // to it.
            for (int i = 0; i < _intelligentFeatureLines.Count; i++)
            {
                _intelligentFeatureLines[i].Clear(initialize);
            }
            _intelligentFeatureLines.Clear();

            for (int i = 0; i < _singlePointFeatureLines.Count; i++)
            {
                _singlePointFeatureLines[i].Clear(initialize);
            }
            _singlePointFeatureLines.Clear();

            // Each inner list is emptied after its lines are cleared, and then the keys are
            // removed.
            foreach (var item in _lateralIntelligentFeatureLines)
            {
                foreach (var entry in item.Value)
                {
                    entry.Clear(initialize);
                }
                item.Value.Clear();
            }
            _lateralIntelligentFeatureLines.Clear();

            foreach (var item in _lateralSinglePointFeatureLines)
            {
                foreach (var entry in item.Value)
                {
                    entry.Clear(initialize);
                }
                item.Value.Clear();
            }
            _lateralSinglePointFeatureLines.Clear();

        // Offset baselines are handled like the other child lists: each child is cleared first,
        // then the list is emptied.
        for (int i = 0; i < _offsetBaselines.Count; i++)
        {
            _offsetBaselines[i].Clear(initialize);
        }

        _offsetBaselines.Clear();

        for (int i = 0; i < _appliedAssemblies.Count; i++)
            {
                _appliedAssemblies[i].Clear(initialize);
            }

            _appliedAssemblies.Clear();
            // The station lists hold plain doubles and only need emptying. Index, StartStation,
            // EndStation and both handles are left untouched by Clear.
            _sortedStations.Clear();
            _additionalStations.Clear();
            if (initialize)
            {
                Initialize();
            }
        }
        /// <summary>
        /// Read in a region to an in memory feature line collection container.
        /// </summary>
        /// <param name="br">Reader.</param>
        public void Read(BinaryReader br)
        {
            // Without a flag the region is read at double precision, which matches the
            // one-argument Write.
            Read(br, true);
        }

        /// <summary>
        /// Read in a region to an in memory feature line collection container.
        /// </summary>
        /// <param name="br">Reader.</param>
        /// <param name="doublePrecision">Read with double precision?</param>
        public void Read(BinaryReader br, bool doublePrecision)
        {
            // Read appends to the existing collections and does not replace them. An instance that
            // already holds data keeps it alongside the new items unless Clear is called first.
            try
            {
                Index = br.ReadInt32();
                AssemblyHandle = VesperFormat.ReadBinString(br);
                CorridorHandle = VesperFormat.ReadBinString(br);

                // The count sets the byte width of the block. For example, a count of 3 takes 24
                // bytes at double precision and 12 bytes at single precision.
                int count = br.ReadInt32();
                if (doublePrecision)
                {
                    for (int i = 0; i < count; i++)
                    {
                        _sortedStations.Add(br.ReadDouble());
                    }
                }
                else
                {
                    for (int i = 0; i < count; i++)
                    {
                        _sortedStations.Add(br.ReadSingle());
                    }
                }

                // The count variable is reused. The additional stations follow the sorted stations
                // directly, with the same count-then-values layout.
                count = br.ReadInt32();
                if (doublePrecision)
                {
                    for (int i = 0; i < count; i++)
                    {
                        _additionalStations.Add(br.ReadDouble());
                    }
                }
                else
                {
                    for (int i = 0; i < count; i++)
                    {
                        _additionalStations.Add(br.ReadSingle());
                    }
                }
                // Start and end stations come after both lists, because Write emits them in that
                // position.
                if (doublePrecision)
                {
                    StartStation = br.ReadDouble();
                    EndStation = br.ReadDouble();
                }
                else
                {
                    StartStation = br.ReadSingle();
                    EndStation = br.ReadSingle();
                }

                // Each offset baseline consumes its own part of the stream. The loop therefore
                // relies on each entry's Read leaving the stream at the start of the next entry.
                int maxI = br.ReadInt32();
                for (int i = 0; i < maxI; i++)
                {
                    DumpCivil3DCorridorOffsetBaseline entry = new DumpCivil3DCorridorOffsetBaseline();
                    entry.Read(br, doublePrecision);
                    _offsetBaselines.Add(entry);
                }

                maxI = br.ReadInt32();
                for (int i = 0; i < maxI; i++)
                {
                    DumpCivil3DCorridorAppliedAssembly entry = new DumpCivil3DCorridorAppliedAssembly();
                    entry.Read(br, doublePrecision);
                    _appliedAssemblies.Add(entry);
                }

                //major
                count = br.ReadInt32();
                // The intelligent feature lines are read with the same count-then-entries pattern
                // as the earlier lists.
                for (int i = 0; i < count; i++)
                {
                    DumpCivil3DIntelligentFeatureline dumpFeatureLine = new DumpCivil3DIntelligentFeatureline();
                    dumpFeatureLine.Read(br, doublePrecision);
                    _intelligentFeatureLines.Add(dumpFeatureLine);
                }
                //minor
                count = br.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    DumpCivil3DSinglePointFeatureline dumpSinglePointFeatureLine = new DumpCivil3DSinglePointFeatureline();
                    dumpSinglePointFeatureLine.Read(br, doublePrecision);
                    _singlePointFeatureLines.Add(dumpSinglePointFeatureLine);
                }

                //lat extrapolation
                count = br.ReadInt32();
                // Each group is stored as a key string, an int line count, and then that many
                // lines.
                for (int i = 0; i < count; i++)
                {
                    // The key is read before the count, because Write emits each key first.
                    string offsetID = VesperFormat.ReadBinString(br);
                    int lineCount = br.ReadInt32();
                    // A zero count creates no list and no key. The loop still moves on correctly,
                    // since no line data follows that count.
                    if (lineCount != 0)
                    {
                        List<DumpCivil3DIntelligentFeatureline> intelligentFeaturelines = new List<DumpCivil3DIntelligentFeatureline>();
                        for (int j = 0; j < lineCount; j++)
                        {
                            DumpCivil3DIntelligentFeatureline dumpFeatureLine = new DumpCivil3DIntelligentFeatureline();
                            dumpFeatureLine.Read(br, doublePrecision);
                            intelligentFeaturelines.Add(dumpFeatureLine);
                        }
                        // Dictionary.Add throws on a duplicate key. That exception is caught below
                        // and rethrown as a VesperException.
                        _lateralIntelligentFeatureLines.Add(offsetID, intelligentFeaturelines);
                    }
                }
                //lat extrapolation
                count = br.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    string offsetID = VesperFormat.ReadBinString(br);
                    // The single-point groups mirror the intelligent groups above: a key, a count,
                    // then the lines.
                    int lineCount = br.ReadInt32();
                    if (lineCount != 0)
                    {
                        List<DumpCivil3DSinglePointFeatureline> singlePointFeatureLines = new List<DumpCivil3DSinglePointFeatureline>();
                        for (int j = 0; j < lineCount; j++)
                        {
                            DumpCivil3DSinglePointFeatureline dumpSinglePointFeatureLine = new DumpCivil3DSinglePointFeatureline();
                            dumpSinglePointFeatureLine.Read(br, doublePrecision);
                            singlePointFeatureLines.Add(dumpSinglePointFeatureLine);
                        }
                        _lateralSinglePointFeatureLines.Add(offsetID, singlePointFeatureLines);
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure in the stream, the string reads or a nested Read is wrapped with
                // FileIO as the reason, and the original is kept as the inner exception. The
                // message is formatted with DumpCivil3DContainer as the element type.
                throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer), e, VesperExceptionReason.FileIO);
            }
        }

        /// <summary>
        /// Write out a a collection of feature lines.
        /// </summary>
        /// <param name="bw">Date stream writer.</param>
        public void Write(BinaryWriter bw)
        {
            // Double precision by default, so that streams written this way round-trip through the
            // one-argument Read.
            Write(bw, true);
        }

        /// <summary>
        /// Write out a a collection of feature lines.
        /// </summary>
        /// <param name="bw">Date stream writer.</param>
        /// <param name="doublePrecision">Write with double precision?</param>
        public void Write(BinaryWriter bw, bool doublePrecision)
        {
            try
            {
                // The field order here must match Read step for step. Reordering either method
                // shifts every value that follows.
                bw.Write(Index);
                VesperFormat.WriteBinString(bw, AssemblyHandle);
                VesperFormat.WriteBinString(bw, CorridorHandle);

                // The count comes before the values so that Read knows how many numbers to
                // consume.
                bw.Write(_sortedStations.Count);
                if (doublePrecision)
                {
                    foreach (var item in _sortedStations)
                    {
                        bw.Write(item);
                    }
                }
                else
                {
                    foreach (var item in _sortedStations)
                    {
                        // Each station is rounded to the nearest float, which holds about seven
                        // significant digits. For example, 100000.123 is stored as 100000.125,
                        // since floats near 100000 are spaced 0.0078125 apart.
                        bw.Write((float)item);
                    }
                }

                bw.Write(_additionalStations.Count);
                if (doublePrecision)
                {
                    foreach (var item in _additionalStations)
                    {
                        bw.Write(item);
                    }
                }
                else
                {
                    foreach (var item in _additionalStations)
                    {
                        bw.Write((float)item);
                    }
                }

                // Start and end stations get the same precision choice as the lists, so Read can
                // take the fixed widths in the same order.
                if (doublePrecision)
                {
                    bw.Write(StartStation);
                    bw.Write(EndStation);
                }
                else
                {
                    // The narrowing casts apply the same rounding as the station lists.
                    bw.Write((float)StartStation);
                    bw.Write((float)EndStation);
                }

                // Each nested offset baseline writes itself after the count, using the same
                // precision flag.
                bw.Write(_offsetBaselines.Count);
                for (int i = 0; i < _offsetBaselines.Count; i++)
                {
                    _offsetBaselines[i].Write(bw, doublePrecision);
                }

                // Applied assemblies follow the offset baselines, matching the order Read expects.
                bw.Write(_appliedAssemblies.Count);
                for (int i = 0; i < _appliedAssemblies.Count; i++)
                {
                    _appliedAssemblies[i].Write(bw, doublePrecision);
                }

                //major
                bw.Write(_intelligentFeatureLines.Count);
                foreach (var item in _intelligentFeatureLines)
                {
                    item.Write(bw, doublePrecision);
                }
                //minor
                bw.Write(_singlePointFeatureLines.Count);
                foreach (var item in _singlePointFeatureLines)
                {
                    item.Write(bw, doublePrecision);
                }
                //lat major
                bw.Write(_lateralIntelligentFeatureLines.Count);
                // Keys are written in the dictionary's enumeration order, and Read adds them back
                // in stream order.
                foreach (var entry in _lateralIntelligentFeatureLines)
                {
                    VesperFormat.WriteBinString(bw, entry.Key);
                    // An empty list is written with a count of 0, and Read skips such a key, as
                    // noted above.
                    bw.Write(entry.Value.Count);
                    foreach (var entry1 in entry.Value)
                    {
                        entry1.Write(bw, doublePrecision);
                    }
                }
                //lat minor
                bw.Write(_lateralSinglePointFeatureLines.Count);
                // The single-point groups use the same key, count and lines layout as the
                // intelligent groups.
                foreach (var entry in _lateralSinglePointFeatureLines)
                {
                    VesperFormat.WriteBinString(bw, entry.Key);
                    bw.Write(entry.Value.Count);
                    foreach (var entry1 in entry.Value)
                    {
                        entry1.Write(bw, doublePrecision);
                    }
                }
            }
            catch (Exception e)
            {
                // Write failures are wrapped the same way as in Read, with the writing message,
                // the same element type and the FileIO reason.
                throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer), e, VesperExceptionReason.FileIO);
            }
        }
        #endregion Methods
    }
}
