using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// This class is used to store low level Civil 3D metadata about the current drawing file.
    /// </summary>
    public class VesperInfoCivil3DSource : VesperElement
    {
        #region Constructors

        /// <summary>
        /// The default constructor.
        /// </summary>
        public VesperInfoCivil3DSource()
        {
            // The three strings start empty so WriteBinString never gets a null from a
            // default-built element.
            Initialize();
        }

        /// <summary>
        /// Creates a new element with the specified parameters.
        /// </summary>
        /// <param name="drawingFileName">Name of the drawing file.</param>
        /// <param name="drawingFilePath">Drawing file path.</param>
        /// <param name="applicationVersion">Application version.</param>
        public VesperInfoCivil3DSource(string drawingFileName, string drawingFilePath, string applicationVersion)
        {
            // Initialize runs first so every field is defined before the arguments overwrite it.
            Initialize();
            DrawingFileName = drawingFileName;
            DrawingFilePath = drawingFilePath;
            ApplicationVersion = applicationVersion;
        }
        #endregion Constructors

        #region Interface
        /// <summary>
        /// The element's variation of the general <see cref="VesperElement"/> enumeration.
        /// </summary>
        public override VesperElementType ElementType
        {
            get { return VesperElementType.InfoCivil3DSource; }
        }

        /// <summary>
        /// The element's version when written.
        /// </summary>
        public override int ElementVersion
        {
            get { return 1; }
        }

        /// <summary>
        /// Is this element capable of being written and read individually or must it always be a top level element written to a Vesper file? 
        /// </summary>
        public override bool AllowIndividualReading
        {
            // Unlike the corridor tags, this element can be read and written on its own.
            get { return true; }
        }

        /// <summary>
        /// The element can be individually selected in a Vesper file while writing.
        /// </summary>
        public override bool AllowSelection
        {
            get { return false; }
        }

        /// <summary>
        /// Name of the Civil 3D drawing file.
        /// </summary>
        public string DrawingFileName { get; set; }

        /// <summary>
        /// Path of the Civil 3D drawing file.
        /// </summary>
        public string DrawingFilePath { get; set; }

        /// <summary>
        /// Application version.
        /// </summary>
        public string ApplicationVersion { get; set; }
        #endregion Interface

        #region Methods

        /// <summary>
        /// Sets all three strings to empty, which a write then stores as empty strings.
        /// </summary>
        private void Initialize()
        {
            DrawingFileName = string.Empty;
            DrawingFilePath = string.Empty;
            ApplicationVersion = string.Empty;
        }

        /// <summary>
        /// Reads the element and all sub elements into memory from a VSP.
        /// </summary>
        /// <param name="br">Vesper file from which to read.</param>
        public override void Read(BinaryReader br)
        {
            Read(br, true);
        }

        /// <summary>
        /// Reads the element and all subelements into memory from a VSP.
        /// </summary>
        /// <param name="br">Vesper file from which to read.</param>
        /// <param name="doublePrecision">read with double precision for float values?</param>
        public override void Read(BinaryReader br, bool doublePrecision)
        {
            //keep track of any problems reading and appropriately re-throw ...
            try
            {
                // Reading always starts at the stored FilePosition, so that position must be valid
                // first.
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
                // The chunk length is read only to move the stream past it and is not checked.
                VesperFormat.ReadChunkLength(br, doublePrecision);

                // The strings must be read in the same order they are written: file name, path,
                // then version.
                DrawingFileName = VesperFormat.ReadBinString(br);
                DrawingFilePath = VesperFormat.ReadBinString(br);
                ApplicationVersion = VesperFormat.ReadBinString(br);

                // Subelements are read in list order after the strings, so the list must already
                // match the file's layout.
                for (int i = 0; i < Elements.Count; i++)
                {
                    Elements[i].Read(br, doublePrecision);
                }
            }
            catch (Exception e)
            {
                // Failures are wrapped as FileIO VesperException, and IsRead stays unchanged.
                throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType), e, VesperExceptionReason.FileIO);
            }
            IsRead = true;
        }

        /// <summary>
        /// Writes the element and all subelements to a VSP.
        /// </summary>
        /// <param name="bw">Vesper file to which to write.</param>
        public override void Write(BinaryWriter bw)
        {
            Write(bw, true);
        }

        /// <summary>
        /// Writes the element and all subelements to a VSP.
        /// </summary>
        /// <param name="bw">Vesper file to which to write.</param>
        /// <param name="doublePrecision">Write with double precision for float values ?</param>
        public override void Write(BinaryWriter bw, bool doublePrecision)
        {
            //keep track of any problems writing and appropriately re-throw ...
            long filePos = -1;
            try
            {
                //write chunk head ...
                filePos = VesperFormat.WriteChunkHead(bw, doublePrecision);

                // This element has no floating-point fields, so the precision flag affects only
                // the chunk head, the length and the subelements.
                VesperFormat.WriteBinString(bw, DrawingFileName);
                VesperFormat.WriteBinString(bw, DrawingFilePath);
                VesperFormat.WriteBinString(bw, ApplicationVersion);

                //write sub elements
                for (int i = 0; i < Elements.Count; i++)
                {
                    Elements[i].Write(bw, doublePrecision);
                }

                //write chunk length
                VesperFormat.WriteChunkLength(bw, doublePrecision, filePos);
            }
            catch (Exception e)
            {
                throw new VesperException(string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType), e, VesperExceptionReason.FileIO);
            }
            // The position is recorded only after a full write, so a later Read seeks to this
            // chunk.
            IsWritten = true;
            FilePosition = filePos;
        }

        /// <summary>
        /// Clears all memory associated within this element and optionally any sub elements and re-initializes it.
        /// </summary>
        /// <param name="initialize">Re-initialize the element?</param>
        /// <param name="removeElements">Remove sub elements?</param>
        public override void Clear(bool initialize, bool removeElements)
        {
            // The base clears shared state first; then the strings go back to empty.
            base.Clear(initialize, removeElements);
            if (initialize) Initialize();
        }
        #endregion Methods

        #region Debugging
        /// <summary>
        /// Converts the element and all subelements to an alpha numeric dump.
        /// </summary>
        /// <returns>The bound element and all subelements as a string.</returns>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());
            sb.AppendFormat("Drawing File : {0}\n", DrawingFileName);
            sb.AppendFormat("Drawing Path : {0}\n", DrawingFilePath);
            sb.AppendFormat("C3D Version : {0}\n", ApplicationVersion);
            return sb.ToString();
        }
        #endregion Debugging
    }
}
