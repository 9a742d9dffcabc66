using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// Baseline held at a fixed offset and elevation from the main baseline, with its own feature
    /// lines.
    /// </summary>
    public class ExportHardcodedOffsetBaseLine : ExportBaseBaseLine
    {
        public override ExportElementType ElementType
        {
            get { return ExportElementType.C3DHardcodedOffsetBaseLine; }
        }

        /// <summary>
        /// Offset and elevation from the main baseline.
        /// </summary>
        public double[] OffsetElevationFromMainBaseline
        {
            get;
            set;
        }

        public ExportBaseLineFeatureLines RelatedOffsetBaselineFeatureLines
        {
            get { return relatedOffsetBaselineFeatureLines; }
        }

        /// <summary>
        /// The base record, then the offset and elevation (count and values) and the feature lines
        /// behind their count, as ExportOffsetBaseLine writes them.
        /// </summary>
        public override void Write(BinaryWriter bw)
        {
            base.Write(bw);
            double[] offsetElevation = OffsetElevationFromMainBaseline ?? new double[0];
            bw.Write(offsetElevation.Length);
            for (int i = 0; i < offsetElevation.Length; i++)
            {
                bw.Write(offsetElevation[i]);
            }
            bw.Write(relatedOffsetBaselineFeatureLines.FeatureLinesCol.FeatureLines.Count);
            if (relatedOffsetBaselineFeatureLines.FeatureLinesCol.FeatureLines.Count > 0)
            {
                relatedOffsetBaselineFeatureLines.Write(bw);
            }
        }

        public override void Read(BinaryReader br)
        {
            base.Read(br);
            OffsetElevationFromMainBaseline = new double[br.ReadInt32()];
            for (int i = 0; i < OffsetElevationFromMainBaseline.Length; i++)
            {
                OffsetElevationFromMainBaseline[i] = br.ReadDouble();
            }
            if (br.ReadInt32() > 0)
            {
                relatedOffsetBaselineFeatureLines.Read(br);
            }
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());
            sb.Append("\n--- Hardcoded Offset Baseline additional data ---\n\n");
            if (OffsetElevationFromMainBaseline != null && OffsetElevationFromMainBaseline.Length > 1)
            {
                sb.AppendFormat("Offset from Main Baseline    : {0}\n", OffsetElevationFromMainBaseline[0]);
                sb.AppendFormat("Elevation from Main Baseline : {0}\n", OffsetElevationFromMainBaseline[1]);
            }
            return sb.ToString();
        }

        private readonly ExportBaseLineFeatureLines relatedOffsetBaselineFeatureLines = new ExportBaseLineFeatureLines();
    }
}
