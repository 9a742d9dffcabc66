/*
 * Serialises feature-line data for one corridor baseline through two classes. One is a small
 * per-code record, and the other is a baseline element that carries a name, a main-baseline flag,
 * an optional array of code names and a nested feature-line collection. Each class writes its
 * fields in a fixed order and reads them back in that same order, so its two methods must change
 * together.
 */
using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    public class ExportFeatureLineCodeInfo
    {
        public string CodeName { get; set; }
        public bool IsConnect { get; set; } // Whether in "Feature Line Codes" that link is to be connected (from "LinkConnected" key in return feature line codes values dictionary)
        public bool IsDraw { get; set; } // Whether in "Feature Line Codes" that link is to be drawn (from "LinkDrawn" key in return feature line codes values dictionary)

        /// <summary>
        /// Writes CodeName first, then the two flags as single-byte booleans; Read expects exactly
        /// this order.
        /// </summary>
        public void Write(BinaryWriter bw)
        {
            ExportElement.WriteBinString(bw, CodeName);
            bw.Write(IsConnect);
            bw.Write(IsDraw);
        }

        public void Read(BinaryReader br)
        {
            CodeName = ExportElement.ReadBinString(br);
            IsConnect = br.ReadBoolean();
            IsDraw = br.ReadBoolean();
        }
    }

    public class ExportBaseLineFeatureLines : ExportElement
    {
        public override ExportElementType ElementType { get { return ExportElementType.C3DBaseLineFeatureLines; } }

        public string[] CodeNames { get; set; }

        public string HardcodedOffsetBaselineName { get; set; }
        public bool IsMainBaseline { get; set; }
        public ExportFeatureLinesCol FeatureLinesCol { get { return featureLinesCol; } }

        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());
            WriteElementData(bw);

            WriteBinString(bw, HardcodedOffsetBaselineName);
            bw.Write(IsMainBaseline);

            // Non-Object

            if (CodeNames == null)
            {
                // A null array is written as a count of zero, the same as an empty one.
                int len = 0;
                bw.Write(len);
            }
            else
            {
                // Count first, then each name, so Read can size the array before reading the
                // strings.
                bw.Write(CodeNames.Length);
                for (int i = 0; i < CodeNames.Length; i++)
                {
                    WriteBinString(bw, CodeNames[i]);
                }
            }

            featureLinesCol.Write(bw);
        }

        public override void Read(BinaryReader br)
        {
            // The type name is consumed only to advance the stream.
            string dummy = ReadBinString(br);
            ReadElementData(br);

            this.HardcodedOffsetBaselineName = ReadBinString(br);
            this.IsMainBaseline = br.ReadBoolean();


            // Non-Object

            int len = br.ReadInt32();
            // For a count of zero CodeNames is left untouched, so an empty array written out comes
            // back as null on a fresh instance.
            if (len > 0)
            {
                CodeNames = new string[len];
                for (int i = 0; i < len; i++)
                {
                    CodeNames[i] = ReadBinString(br);
                }
            }

            // The feature-line collection comes last in the stream, after the code names.
            featureLinesCol.Read(br);
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append(base.AsString());

            sb.AppendFormat("Hardcoded Offset Baseline Name : {0}\n", this.HardcodedOffsetBaselineName);
            sb.AppendFormat("Is Main Baseline               : {0}\n", this.IsMainBaseline);

            // Null and empty arrays print differently here even though both are stored as a zero
            // count; the feature-line collection is not included in the dump.
            if (CodeNames != null)
            {
                sb.AppendFormat("CodeNames Count                : {0}\n", this.CodeNames.Length);

                sb.AppendFormat("\n--- Code Names ---\n");
                for (int i = 0; i < CodeNames.Length; i++)
                {
                    sb.AppendFormat("[{0}] : {1}\n", i, CodeNames[i]);
                }
            }
            else
            {
                sb.AppendFormat("CodeNames Count                : NULL\n");
            }

            return sb.ToString();
        }

        #region Instance Variables

        private ExportFeatureLinesCol featureLinesCol = new ExportFeatureLinesCol();

        #endregion
    }
}
