/*
 * Stands in for an element of type Undefined: it reads the children it holds from its recorded
 * file position but writes nothing of its own.
 */
using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace ObreRel.Data.Vesper {
    public class VesperUndefinedElement : VesperElement {
        public override VesperElementType ElementType {
            get { return VesperElementType.Undefined; }
        }

        public override int ElementVersion {
            get { return 1; }
        }

        public override bool AllowIndividualReading {
            get { return false; }
        }

        public override bool AllowSelection {
            get { return false; }
        }

        #region READ/WRITE

        public override void Read(BinaryReader br) {
            Read(br, true);
        }

        /// <summary>
        /// Seeks to FilePosition, which needs a seekable stream, and reads past the chunk length
        /// without using it. It then reads each child in Elements in list order. IsRead is set only
        /// when all of this succeeds, because an exception leaves the method first.
        /// </summary>
        public override void Read(BinaryReader br, bool doublePrecision) {
            try {
                br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
                VesperFormat.ReadChunkLength(br, doublePrecision);

                for (int i = 0; i < Elements.Count; i++) {
                    Elements[i].Read(br, doublePrecision);
                }
            }
            catch (Exception ex) {
                throw new VesperException(
                    string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType),
                    ex, VesperExceptionReason.FileIO);
            }

            IsRead = true;
        }

        public override void Write(BinaryWriter bw) {
            Write(bw, true);
        }

        // we don't have data to write for an undefined element,
        // so any actions the user requests are ignored
        public override void Write(BinaryWriter bw, bool doublePrecision) { }

        #endregion

        #region INITIALIZATION

        public override void Clear(bool initialize, bool removeElements) {
            base.Clear(initialize, removeElements);
        }

        #endregion

        /// <summary>
        /// Adds nothing to the base text, so the result equals base.AsString().
        /// </summary>
        public override string AsString() {
            StringBuilder text = new StringBuilder();
            text.Append(base.AsString());

            return text.ToString();
        }
    }
}
