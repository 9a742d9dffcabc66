using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using Ignytion.CommonUtilities;
using Ignytion.Core.Geometry;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Shape element of a Vesper file.
    /// </summary>
    public class VesperShape : VesperElement
    {
        /// <summary>
        /// Type of element.
        /// </summary>
        public override VesperElementType ElementType
        {
            get { return VesperElementType.Shape; }
        }

        /// <summary>
        /// Version of element.
        /// </summary>
        /// <remarks>
        /// Zero indicates file data file version.
        /// </remarks>
        public override int ElementVersion
        {
            get { return 1; }
        }

        /// <summary>
        /// Should this element be included when individual reads are executed?
        /// </summary>
        public override bool AllowIndividualReading
        {
            get { return true; }
        }

        /// <summary>
        /// Should this element be considered when executing selections?
        /// </summary>
        public override bool AllowSelection
        {
            get { return true; }
        }

        /// <summary>
        /// The name of the shape.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Splines of the shape.
        /// </summary>
        public IList<VesperSpline> Splines
        {
            get { return _splines; }
        }

        /// <summary>
        /// Total number of knots in the shape.
        /// </summary>
        public int TotalKnotCount
        {
            // This count is worked out from the splines each time it is read and is never stored.
            // For example, two splines of 3 and 5 knots give 8.
            get
            {
                int cntKnots = 0;
                for (int i = 0; i < _splines.Count; i++)
                    cntKnots += _splines[i].Knots.Count;

                return (cntKnots);
            }
        }

        private readonly List<VesperSpline> _splines = new List<VesperSpline>();

        /// <summary>
        /// Constructs a Vesper Shape object.
        /// </summary>
        public VesperShape()
        {
            Initialize();
        }

        private void Initialize()
        {
            Name = string.Empty;
        }

        /// <summary>
        /// Reads the element data from a file.
        /// </summary>
        /// <param name="br">Binary reader.</param>
        public override void Read(BinaryReader br)
        {
            // assume all data is double precision
            Read(br, true);
        }

        /// <summary>
        /// Reads the element data from a file.
        /// </summary>
        /// <param name="br">Binary reader.</param>
        /// <param name="doublePrecision">Read in double precision.</param>
        /// <remarks>
        /// <para>
        /// For internal use only.
        /// </para>
        /// </remarks>
        public override void Read(BinaryReader br, bool doublePrecision)
        {
            // Everything from the seek to the attached elements sits in one try, so any failure
            // reaches the caller as a VesperException with reason FileIO. IsRead is then left
            // unchanged.
            try
            {
                // move to location of object
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);

                // skip length
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // read name
                Name = VesperFormat.ReadBinString(br);

                // read count of splines
                var cntSplines = br.ReadInt32();
                // Read appends to _splines and does not clear it. Each spline is stored as its
                // knot count, then its closed flag, then its knots. This order must stay the same
                // as in Write.
                for (int i = 0; i < cntSplines; i++)
                {
                    // instantiate spline to hold knots
                    var sr = new VesperSpline();

                    // read number of knots
                    var cntKnots = br.ReadInt32();

                    // read closed flag
                    sr.IsClosed = br.ReadBoolean();

                    // read all knots
                    VesperFormat.Read(br, sr.Knots, cntKnots, doublePrecision);

                    // store in spline list
                    _splines.Add(sr);
                }

                // read attached elements
                for (int i = 0; i < Elements.Count; i++)
                    Elements[i].Read(br, doublePrecision);
            }
            catch (Exception e)
            {
                // wrap exceptions in a Vesper exception
                throw new VesperException(
                    string.Format(
                        CultureInfo.InvariantCulture,
                        Localizer.Get("ExceptionReadingElement"),
                        ElementType),
                        e,
                        VesperExceptionReason.FileIO);
            }

            // flag items as read
            IsRead = true;
        }

        /// <summary>
        /// Writes the element data to a file.
        /// </summary>
        /// <param name="bw">Binary writer.</param>
        public override void Write(BinaryWriter bw)
        {
            // use double precision
            Write(bw, true);
        }

        /// <summary>
        /// Writes the element data to a file.
        /// </summary>
        /// <param name="bw">Binary writer.</param>
        /// <param name="doublePrecision">Write in double precision.</param>
        /// <remarks>
        /// <para>
        /// For internal use only.
        /// </para>
        /// </remarks>
        public override void Write(BinaryWriter bw, bool doublePrecision)
        {
            // remember file position - need to come back to update length
            long lPos = -1;
            // The field order here is the file layout and must match Read exactly: name, spline
            // count, then for each spline its knot count, closed flag and knots, then the attached
            // elements.
            try
            {
                // enough data to cache length for quicker skipping?
                lPos = VesperFormat.WriteChunkHead(bw, doublePrecision);

                // write name
                VesperFormat.WriteBinString(bw, Name);

                // write number of splines
                bw.Write(_splines.Count);
                // An empty spline list writes only a count of zero, and Read then loops zero
                // times.
                for (int i = 0; i < _splines.Count; i++)
                {
                    // write number of knots
                    bw.Write(_splines[i].Knots.Count);

                    // write closed flag
                    bw.Write(_splines[i].IsClosed);

                    // write knots
                    VesperFormat.Write(bw, _splines[i].Knots, doublePrecision);
                }

                // write any attached elements
                for (int i = 0; i < Elements.Count; i++)
                    Elements[i].Write(bw, doublePrecision);

                // update length
                VesperFormat.WriteChunkLength(bw, doublePrecision, lPos);
            }
            catch (Exception e)
            {
                // wrap exceptions in a Vesper exception
                throw new VesperException(
                    string.Format(
                        CultureInfo.InvariantCulture,
                        Localizer.Get("ExceptionWritingElement"),
                        ElementType),
                        e,
                        VesperExceptionReason.FileIO);
            }

            // flag items as written
            IsWritten = true;

            // store file position
            FilePosition = lPos;
        }

        /// <summary>
        /// Clears all data of the element.
        /// </summary>
        /// <param name="initialize">Should the object members be initialized?</param>
        /// <param name="removeElements">Should the attached elements be removed from the list?</param>
        public override void Clear(bool initialize, bool removeElements)
        {
            // Each spline is cleared with the same initialize flag before the list is emptied, so
            // the spline objects are reset as well as dropped.
            for (int i = 0; i < _splines.Count; i++)
                _splines[i].Clear(initialize);
            _splines.Clear();
            base.Clear(initialize, removeElements);
            // Initialize runs after base.Clear, so Name ends up as an empty string rather than
            // whatever the base left.
            if (initialize)
                Initialize();
        }

        /// <summary>
        /// Returns a string with all data.
        /// </summary>
        /// <returns>String with all data.</returns>
        public override string AsString()
        {
            // setup a string builder
            var sb = new StringBuilder();

            // add basic data
            sb.Append(base.AsString());

            // CurrentCulture is used, so numbers in the dump follow the machine's decimal
            // separator. The text is for reading, not for parsing back.
            sb.AppendFormat(CultureInfo.CurrentCulture, "Name : {0}\n",
                Name);

            sb.AppendFormat(CultureInfo.CurrentCulture, "Number of Splines : {0}\n",
                _splines.Count);
            sb.AppendFormat(CultureInfo.CurrentCulture, "Total Knot Count : {0}\n",
                TotalKnotCount);

            for (int i = 0; i < _splines.Count; i++)
            {
                sb.AppendFormat(CultureInfo.CurrentCulture, "\n--- Spline # {0} ---\n", i);
                sb.AppendFormat(CultureInfo.CurrentCulture, "IsClosed : {0}\n",
                    _splines[i].IsClosed);
                sb.AppendFormat(CultureInfo.CurrentCulture, "Knots : {0}\n\n",
                    _splines[i].Knots.Count);
                for (int j = 0; j < _splines[i].Knots.Count; j++)
                {
                    // Every knot is expected to have at least three points, because Points[0] to
                    // Points[2] are indexed directly. A knot with fewer points throws here.
                    sb.AppendFormat(CultureInfo.CurrentCulture, "[{0}] {1}/{2} : " +
                        "{3}, {4}, {5} ({6}, {7}, {8} - {9}, {10}, {11})\n",
                        j,
                        _splines[i].Knots[j].KnotType,
                        _splines[i].Knots[j].LineType,
                        _splines[i].Knots[j].Points[0].X,
                        _splines[i].Knots[j].Points[0].Y,
                        _splines[i].Knots[j].Points[0].Z,
                        _splines[i].Knots[j].Points[1].X,
                        _splines[i].Knots[j].Points[1].Y,
                        _splines[i].Knots[j].Points[1].Z,
                        _splines[i].Knots[j].Points[2].X,
                        _splines[i].Knots[j].Points[2].Y,
                        _splines[i].Knots[j].Points[2].Z
                        );
                }
            }

            // return data
            return sb.ToString();
        }
    }
}
