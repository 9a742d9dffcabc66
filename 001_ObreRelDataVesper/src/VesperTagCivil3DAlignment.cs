using System;
using System.Globalization;
using System.IO;
using System.Text;
using Ignytion.CommonUtilities;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Tag element attached to alignments created with AutoCAD Civil3D.
    /// </summary>
    public class VesperTagCivil3DAlignment : VesperElement
    {
        /// <summary>
        /// Type of element.
        /// </summary>
        public override VesperElementType ElementType
        {
            get { return VesperElementType.TagCivil3DAlignment; }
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
            // This tag is a child record, so it is left out of individual reads and of selections.
            get { return false; }
        }

        /// <summary>
        /// Should this element be considered when executing selections?
        /// </summary>
        public override bool AllowSelection
        {
            get { return false; }
        }

        /// <summary>
        /// Count of knots in the parent object at the time of export.
        /// </summary>
        public int TotalKnotCount { get; set; }

        /// <summary>
        /// Alignment type (see AlignmentType class for values).
        /// </summary>
        public int AlignmentType { get; set; }

        /// <summary>
        /// Whether the alignment is siteless.
        /// </summary>
        public bool IsSiteless { get; set; }

        /// <summary>
        /// Name of the alignment.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Alignment description.
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// Name of a profile with same coordinate system as the alignment.  May be empty.
        /// </summary>
        public string ProfileName { get; set; }

        /// <summary>
        /// Site name of the alignment.
        /// </summary>
        public string SiteName { get; set; }

        /// <summary>
        /// Native (AutoCAD) handle of the alignment.
        /// </summary>
        public string SiteHandle { get; set; }

        /// <summary>
        /// Native (AutoCAD) layer of the alignment.
        /// </summary>
        public string LayerName { get; set; }

        /// <summary>
        /// Station at which the limits of the geometry begins (read only).
        /// </summary>
        public double StartStation { get; set; }

        /// <summary>
        /// Station at which the limits of the geometry ends (read only).
        /// </summary>
        public double EndStation { get; set; }

        /// <summary>
        /// X coordinate of the starting station insertion point (read/write).
        /// </summary>
        public double ReferencePointX { get; set; }

        /// <summary>
        /// Y coordinate of the starting station insertion point (read/write).
        /// </summary>
        public double ReferencePointY { get; set; }

        /// <summary>
        /// Station of the starting station insertion point (read/write).
        /// </summary>
        public double ReferencePointStation { get; set; }

        /// <summary>
        /// Creates a Vesper instance of an Civil3D Alignment tag.
        /// </summary>
        public VesperTagCivil3DAlignment()
        {
            Initialize();
        }

        /// <summary>
        /// Creates a Vesper instance of an Civil3D Alignment tag.
        /// </summary>
        public VesperTagCivil3DAlignment(int totalKnotCount, int alignmentType,
            bool isSiteless, string name, string description, string profileName,
            string siteName, string siteHandle, string layerName,
            double startStation, double endStation,
            double refPointX, double refPointY, double refPointStation)
        {
            // Initialize runs first so that the properties set below are the only ones that differ
            // from the defaults.
            Initialize();

            TotalKnotCount = totalKnotCount;
            AlignmentType = alignmentType;
            IsSiteless = isSiteless;
            Name = name;
            Description = description;
            ProfileName = profileName;
            SiteName = siteName;
            SiteHandle = siteHandle;
            LayerName = layerName;
            StartStation = startStation;
            EndStation = endStation;
            ReferencePointX = refPointX;
            ReferencePointY = refPointY;
            ReferencePointStation = refPointStation;
        }

        private void Initialize()
        {
            // A value of -1 marks a knot count or alignment type that has not been set, because
            // real values come from the exporting source. IsSiteless starts as true.
            TotalKnotCount = -1;
            AlignmentType = -1;
            IsSiteless = true;
            Name = string.Empty;
            Description = string.Empty;
            ProfileName = string.Empty;
            SiteName = string.Empty;
            SiteHandle = string.Empty;
            LayerName = string.Empty;
            StartStation = 0;
            EndStation = 0;
            ReferencePointX = 0;
            ReferencePointY = 0;
            ReferencePointStation = 0;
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

                // read chunk length
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // read total knot count
                TotalKnotCount = br.ReadInt32();

                // read alignment type
                AlignmentType = br.ReadInt32();

                // read siteless flag
                IsSiteless = br.ReadBoolean();

                // read name
                Name = VesperFormat.ReadBinString(br);

                // read description
                Description = VesperFormat.ReadBinString(br);

                // read profile name
                ProfileName = VesperFormat.ReadBinString(br);

                // read site name
                SiteName = VesperFormat.ReadBinString(br);

                // read handle
                SiteHandle = VesperFormat.ReadBinString(br);

                // read layer name
                LayerName = VesperFormat.ReadBinString(br);

                // read stations and reference point
                if (doublePrecision)
                {
                    // The five doubles must be read in the order Write puts them. In single
                    // precision each value takes 4 bytes instead of 8, so the doublePrecision flag
                    // must match the one used when writing, or every later field is read from the
                    // wrong offset.
                    StartStation = br.ReadDouble();
                    EndStation = br.ReadDouble();
                    ReferencePointX = br.ReadDouble();
                    ReferencePointY = br.ReadDouble();
                    ReferencePointStation = br.ReadDouble();
                }
                else
                {
                    // A single-precision value is widened to double here. Any precision lost when
                    // it was written as Single is not recovered, so a station such as 12345.678
                    // may come back slightly changed.
                    StartStation = br.ReadSingle();
                    EndStation = br.ReadSingle();
                    ReferencePointX = br.ReadSingle();
                    ReferencePointY = br.ReadSingle();
                    ReferencePointStation = br.ReadSingle();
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
            // The field order here is the file layout and must match Read exactly: the two ints,
            // the siteless flag, six strings, then five reals.
            try
            {
                // enough data to cache length for quicker skipping?
                lPos = VesperFormat.WriteChunkHead(bw, doublePrecision);

                // write total knot count
                bw.Write(TotalKnotCount);

                // write alignment type
                bw.Write(AlignmentType);

                // write "is siteless" flag
                bw.Write(IsSiteless);

                // write name
                VesperFormat.WriteBinString(bw, Name);

                // write description
                VesperFormat.WriteBinString(bw, Description);

                // write profile name
                VesperFormat.WriteBinString(bw, ProfileName);

                // write site name
                VesperFormat.WriteBinString(bw, SiteName);

                // write handle
                VesperFormat.WriteBinString(bw, SiteHandle);

                // write layer name
                VesperFormat.WriteBinString(bw, LayerName);

                // write stations and reference point
                if (doublePrecision)
                {
                    bw.Write(StartStation);
                    bw.Write(EndStation);
                    bw.Write(ReferencePointX);
                    bw.Write(ReferencePointY);
                    bw.Write(ReferencePointStation);
                }
                else
                {
                    // Casting to Single keeps about 7 significant digits, so large coordinates
                    // lose their fractional part. Values larger than Single can hold become
                    // infinity.
                    bw.Write((Single)StartStation);
                    bw.Write((Single)EndStation);
                    bw.Write((Single)ReferencePointX);
                    bw.Write((Single)ReferencePointY);
                    bw.Write((Single)ReferencePointStation);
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
            // clear all properties in base class
            base.Clear(initialize, removeElements);
            // The base clear runs first and Initialize runs after it. With initialize set to false
            // the scalar properties keep their values.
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

            // start with attributes in base object
            sb.Append(base.AsString());

            // No culture is passed, so the current culture formats these values, as it does in the
            // other dumps.
            sb.AppendFormat("Total Knot Count : {0}\n", TotalKnotCount);
            sb.AppendFormat("Alignment Type : {0}\n", AlignmentType);
            sb.AppendFormat("Is Siteless : {0}\n", IsSiteless);
            sb.AppendFormat("Name : {0}\n", Name);
            sb.AppendFormat("Description : {0}\n", Description);
            sb.AppendFormat("Profile Name : {0}\n", ProfileName);
            sb.AppendFormat("Site Name : {0}\n", SiteName);
            sb.AppendFormat("Site Handle : {0}\n", SiteHandle);
            sb.AppendFormat("Layer Name : {0}\n", LayerName);
            sb.AppendFormat("Region Start Station : {0}\n", StartStation);
            sb.AppendFormat("Region End Station : {0}\n", EndStation);
            sb.AppendFormat("Reference Point X,Y : {0}, {1}\n", ReferencePointX, ReferencePointY);
            sb.AppendFormat("Reference Point Station : {0}\n", ReferencePointStation);

            // return data
            return (sb.ToString());
        }
    }
}
