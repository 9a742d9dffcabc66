using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using Ignytion.CommonUtilities;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Civil3D Point Group element used with point systems.
    /// </summary>
    public class VesperCivil3DPointGroup : VesperElement
    {
        /// <summary>
        /// Type of element.
        /// </summary>
        public override VesperElementType ElementType
        {
            get { return VesperElementType.Civil3DPointGroup; }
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
        /// Point group name.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Point group description.
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// The native (e.g. AutoCAD) handle of the point group.
        /// </summary>
        public string Handle { get; set; }

        /// <summary>
        /// Points.
        /// </summary>
        public IList<VesperCivil3DPoint> Points
        {
            get { return _points; }
        }

        private readonly List<VesperCivil3DPoint> _points =
            new List<VesperCivil3DPoint>();

        /// <summary>
        /// Creates a Vesper instance.
        /// </summary>
        public VesperCivil3DPointGroup()
        {
            Initialize();
        }

        /// <summary>
        /// Creates a Vesper instance.
        /// </summary>
        public VesperCivil3DPointGroup(string name, string description, string handle)
        {
            Initialize();
            Name = name;
            Description = description;
            Handle = handle;
        }

        private void Initialize()
        {
            Name = string.Empty;
            Description = string.Empty;
            Handle = string.Empty;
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
            // Any failure while reading is wrapped in a VesperException with reason FileIO. IsRead
            // is then left unchanged.
            try
            {
                // move to location of object
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);

                // skip length
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // read name
                Name = VesperFormat.ReadBinString(br);

                // read handle
                Handle = VesperFormat.ReadBinString(br);

                // read description
                Description = VesperFormat.ReadBinString(br);

                // read number of points
                int cntPoints = br.ReadInt32();

                // read points
                VesperFormat.Read(br, _points, cntPoints, doublePrecision);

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
            // The field order must match Read: name, handle, description, point count, points,
            // then the attached elements.
            try
            {
                // enough data to cache length for quicker skipping?
                lPos = VesperFormat.WriteChunkHead(bw, doublePrecision);

                // write name
                VesperFormat.WriteBinString(bw, Name);

                // write native handle
                VesperFormat.WriteBinString(bw, Handle);

                // write description
                VesperFormat.WriteBinString(bw, Description);

                // write number of points
                bw.Write(_points.Count);

                // write points
                VesperFormat.Write(bw, _points, doublePrecision);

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
            // Points are dropped whatever the flags are. Only the name, description and handle
            // depend on initialize.
            _points.Clear();
            base.Clear(initialize, removeElements);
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

            sb.AppendFormat(CultureInfo.CurrentCulture, "Name : {0}\n", Name);

            sb.AppendFormat(CultureInfo.CurrentCulture, "Handle : {0}\n", Handle);

            sb.AppendFormat(CultureInfo.CurrentCulture, "Description : {0}\n", Description);

            sb.AppendFormat(CultureInfo.CurrentCulture, "Number of Points : {0}\n",
                _points.Count);
            for (int i = 0; i < _points.Count; i++)
            {
                // Each point is expected to have at least four entries in Point, because indexes 0
                // to 3 are read directly. The name and raw description are bracketed so that empty
                // values still show up in the dump.
                sb.AppendFormat(CultureInfo.CurrentCulture, "[{0}] {1}, {2}, {3}, {4}, [{5}], [{6}], {7}\n", i,
                    _points[i].Point[0],
                    _points[i].Point[1],
                    _points[i].Point[2],
                    _points[i].Point[3],
                    _points[i].Name,
                    _points[i].RawDescription,
                    _points[i].Number);
            }

            // return data
            return sb.ToString();
        }
    }
}
