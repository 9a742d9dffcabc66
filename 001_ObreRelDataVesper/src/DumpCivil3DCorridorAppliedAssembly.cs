/*
 * Holds one applied assembly of a corridor: an index, a station, a list of calculated links, a
 * separate filtered list of links, and link sequences grouped by a string key, and moves them to
 * and from a binary stream. Read and Write use the same field order (index, links, filtered links,
 * keyed sequence groups, then station), so the two must change together. The doublePrecision flag
 * is passed down to every child link and sequence and also sets whether the station takes 8 or 4
 * bytes. Read appends to the existing collections, so reading twice into one instance without
 * Clear accumulates entries.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Represents a Dump Civil 3D Corridor Applied Assembly.
    /// </summary>
    public class DumpCivil3DCorridorAppliedAssembly
    {
        #region Attributes
        /// <summary>
        /// All calculated links; Clear calls each link's own Clear before emptying the list.
        /// </summary>
        readonly List<DumpCivil3DCalculatedLink> _calculatedLinks = new List<DumpCivil3DCalculatedLink>();

        /// <summary>
        /// Filled by Read with its own newly read link objects, not with references taken from
        /// _calculatedLinks.
        /// </summary>
        readonly List<DumpCivil3DCalculatedLink> _filteredCalculatedLinks = new List<DumpCivil3DCalculatedLink>();

        /// <summary>
        /// Maps a string key to its link sequences. Read adds only keys whose sequence count is
        /// positive, so a key written with an empty list is absent after reading back.
        /// </summary>
        readonly Dictionary<string, IList<DumpCivil3DCalculatedLinkSequence>> _linkSequencesBySubAsm =
            new Dictionary<string, IList<DumpCivil3DCalculatedLinkSequence>>();

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the index.
        /// </summary>
        /// <value>The index.</value>
        public int Index { get; set; }

        /// <summary>
        /// Gets or sets the station.
        /// </summary>
        /// <value>The station.</value>
        public double Station { get; set; }

        /// <summary>
        /// Gets the calculated links.
        /// </summary>
        /// <value>The calculated links.</value>
        public IList<DumpCivil3DCalculatedLink> CalculatedLinks
        {
            get { return _calculatedLinks; }
        }

        /// <summary>
        /// Gets the filtered calculated links.
        /// </summary>
        /// <value>The filtered calculated links.</value>
        public IList<DumpCivil3DCalculatedLink> FilteredCalculatedLinks
        {
            get { return _filteredCalculatedLinks; }
        }

        /// <summary>
        /// Gets the link sequences by sub assembly.
        /// </summary>
        /// <value>The link sequences by sub assembly.</value>
        public IDictionary<string, IList<DumpCivil3DCalculatedLinkSequence>> LinkSequencesBySubAsm
        {
            get { return _linkSequencesBySubAsm; }
        }

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="DumpCivil3DCorridorAppliedAssembly"/> class.
        /// </summary>
        public DumpCivil3DCorridorAppliedAssembly()
        {
            // Initialize has no body, so a new instance has Index and Station at 0 and every
            // collection empty.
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
            // Children are cleared with the same initialize flag before the list itself is
            // emptied.
            for (var i = 0; i < _calculatedLinks.Count; i++)
            {
                _calculatedLinks[i].Clear(initialize);
            }
            _calculatedLinks.Clear();

            for (var i = 0; i < _filteredCalculatedLinks.Count; i++)
            {
                _filteredCalculatedLinks[i].Clear(initialize);
            }
            _filteredCalculatedLinks.Clear();

            // Only the dictionary is enumerated here; clearing each value list inside the loop
            // leaves the dictionary itself untouched until the Clear below.
            foreach (var item in _linkSequencesBySubAsm)
            {
                foreach (var cLinkSequence in item.Value)
                {
                    cLinkSequence.Clear(initialize);
                }
                item.Value.Clear();
            }

            _linkSequencesBySubAsm.Clear();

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
            // The one-argument overload reads in double precision, matching Write(bw).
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
                // Field order must mirror Write: index, links, filtered links, keyed sequence
                // groups, then station.
                Index = br.ReadInt32();

                var count = br.ReadInt32();
                for (var i = 0; i < count; i++)
                {
                    var cal = new DumpCivil3DCalculatedLink();
                    // Each link reads its own bytes from the stream with the same precision flag,
                    // so the stream position advances past it.
                    cal.Read(br, doublePrecision);
                    _calculatedLinks.Add(cal);
                }

                count = br.ReadInt32();
                for (var i = 0; i < count; i++)
                {
                    var cal = new DumpCivil3DCalculatedLink();
                    cal.Read(br, doublePrecision);
                    _filteredCalculatedLinks.Add(cal);
                }

                count = br.ReadInt32();
                for (var i = 0; i < count; i++)
                {
                    // Each dictionary entry is stored as a key string, a 32-bit sequence count,
                    // then that many sequences.
                    var key = VesperFormat.ReadBinString(br);
                    var lscount = br.ReadInt32();
                    // A count of zero, or a negative count, reads no sequences and adds no key.
                    if (lscount > 0)
                    {
                        var ls = new List<DumpCivil3DCalculatedLinkSequence>(lscount);
                        for (var j = 0; j < lscount; j++)
                        {
                            var cLinkSequence = new DumpCivil3DCalculatedLinkSequence();
                            cLinkSequence.Read(br, doublePrecision);
                            ls.Add(cLinkSequence);
                        }

                        // Dictionary.Add throws on a key already present, including one left by an
                        // earlier Read; that exception is wrapped below.
                        _linkSequencesBySubAsm.Add(key, ls);
                    }
                }

                // Station is read last: 8 bytes as a double, or 4 bytes as a float widened to
                // double, e.g. a stored 1250.5f reads back as 1250.5.
                if (doublePrecision)
                {
                    Station = br.ReadDouble();
                }
                else
                {
                    Station = br.ReadSingle();
                }
            }
            catch (Exception ex)
            {
                // Any failure, including running past the end of the stream, becomes a
                // VesperException that keeps the inner exception; collections may already be
                // partly filled at this point.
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
            // The one-argument overload writes in double precision.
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
                bw.Write(Index);

                // Each count is written as a 32-bit int ahead of its items so Read knows how many
                // to consume.
                bw.Write(_calculatedLinks.Count);
                foreach (var c in _calculatedLinks)
                {
                    c.Write(bw, doublePrecision);
                }

                bw.Write(_filteredCalculatedLinks.Count);
                foreach (var c in _filteredCalculatedLinks)
                {
                    c.Write(bw, doublePrecision);
                }

                // Entries are written in the dictionary's enumeration order; a key with an empty
                // list is still written with a zero count.
                bw.Write(_linkSequencesBySubAsm.Count);
                foreach (var item in _linkSequencesBySubAsm)
                {
                    VesperFormat.WriteBinString(bw, item.Key);

                    bw.Write(item.Value.Count);
                    foreach (var ls in item.Value)
                    {
                        ls.Write(bw, doublePrecision);
                    }
                }

                if (doublePrecision)
                {
                    bw.Write(Station);
                }
                else
                {
                    // Narrowing to float keeps about seven significant digits: a station of
                    // 12345.6789 is stored as roughly 12345.68.
                    bw.Write((float) Station);
                }
            }
            catch (Exception ex)
            {
                // Write failures are wrapped the same way; bytes written before the failure remain
                // in the stream.
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"),
                                  VesperElementType.DumpCivil3DContainer), ex,
                    VesperExceptionReason.FileIO);
            }
        }

        #endregion
    }
}
