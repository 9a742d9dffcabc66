/*
 * Stores one calculated corridor point, with its corridor codes, its station/offset/elevation and
 * XYZ relative to the baseline, optional normals and subassembly-relative values, and sequence
 * flags. Write emits the codes, then the two required triples, then each optional triple behind a
 * presence flag; Read follows the same order and allocates arrays as it goes. The sequence flags
 * are neither written nor read, so after Read they are false. AsString and
 * GetCodesAsDelimitedString give text views of the same data.
 */
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ObreRel.Civil3D.Export
{
    public class ExportCalculatedPoint
    {
        public List<string> CorridorCodes { get { return corridorCodes; } }

        /// <summary>
        /// Each array, when set, is used as three values by Write and AsString; the two
        /// baseline-relative arrays must always be set, while the other four may be null.
        /// </summary>
        public double[] NormalToBaseline { get; set; }
        public double[] NormalToSubassembly { get; set; }
        public double[] StationOffsetElevationToBaseline { get; set; }
        public double[] StationOffsetElevationToSubassembly { get; set; }
        public double[] BaselineXYZ { get; set; }
        public double[] SubassemblyXYZ { get; set; }
        public bool IsConnectedToNextInSequence { get; set; }
        public bool IsConnectedToPreviousInSequence { get; set; }
        public bool IsFirstSequencePoint { get; set; }

        public void Write(BinaryWriter bw)
        {
            // Named locals make the presence flags that precede each optional triple easier to
            // read; each flag is one byte in the stream.
            bool writeAsFalse = false;
            bool writeAsTrue = true;

            bw.Write(corridorCodes.Count);
            for (int i = 0; i < corridorCodes.Count; i++)
            {
                ExportElement.WriteBinString(bw, corridorCodes[i]);
            }

            // The two required triples are interleaved value by value (station then X, offset then
            // Y, elevation then Z), so Read must fill them in the same alternating order.
            for (int i = 0; i < 3; i++)
            {
                bw.Write(StationOffsetElevationToBaseline[i]);
                bw.Write(BaselineXYZ[i]);
            }

            // A false flag stands for a null array, and a true flag is followed by three doubles.
            // With no codes and all four optionals absent a point takes 4 + 48 + 4 = 56 bytes.
            // With all four present it grows by 96 bytes to 152.
            if (NormalToBaseline == null)
            {
                bw.Write(writeAsFalse);
            }
            else
            {
                bw.Write(writeAsTrue);
                for (int i = 0; i < 3; i++)
                {
                    bw.Write(NormalToBaseline[i]);
                }
            }

            if (NormalToSubassembly == null)
            {
                bw.Write(writeAsFalse);
            }
            else
            {
                bw.Write(writeAsTrue);
                for (int i = 0; i < 3; i++)
                {
                    bw.Write(NormalToSubassembly[i]);
                }
            }

            if (StationOffsetElevationToSubassembly == null)
            {
                bw.Write(writeAsFalse);
            }
            else
            {
                bw.Write(writeAsTrue);
                for (int i = 0; i < 3; i++)
                {
                    bw.Write(StationOffsetElevationToSubassembly[i]);
                }
            }

            if (SubassemblyXYZ == null)
            {
                bw.Write(writeAsFalse);
            }
            else
            {
                bw.Write(writeAsTrue);
                for (int i = 0; i < 3; i++)
                {
                    bw.Write(SubassemblyXYZ[i]);
                }
            }
        }

        public void Read(BinaryReader br)
        {
            // Codes are appended to the existing list rather than replacing it.
            int len = br.ReadInt32();
            for (int i = 0; i < len; i++)
            {
                corridorCodes.Add(ExportElement.ReadBinString(br));
            }

            // The required arrays are always allocated fresh, replacing any previous values.
            StationOffsetElevationToBaseline = new double[3];
            BaselineXYZ = new double[3];

            for (int i = 0; i < 3; i++)
            {
                StationOffsetElevationToBaseline[i] = br.ReadDouble();
                BaselineXYZ[i] = br.ReadDouble();
            }

            // When a flag is false the matching property keeps whatever it held, which is null on
            // a new instance.
            bool isIncluded = br.ReadBoolean();
            if (isIncluded)
            {
                NormalToBaseline = new double[3];

                for (int i = 0; i < 3; i++)
                {
                    NormalToBaseline[i] = br.ReadDouble();
                }
            }

            isIncluded = br.ReadBoolean();
            if (isIncluded)
            {
                NormalToSubassembly = new double[3];

                for (int i = 0; i < 3; i++)
                {
                    NormalToSubassembly[i] = br.ReadDouble();
                }
            }

            isIncluded = br.ReadBoolean();
            if (isIncluded)
            {
                StationOffsetElevationToSubassembly = new double[3];

                for (int i = 0; i < 3; i++)
                {
                    StationOffsetElevationToSubassembly[i] = br.ReadDouble();
                }
            }

            isIncluded = br.ReadBoolean();
            if (isIncluded)
            {
                SubassemblyXYZ = new double[3];

                for (int i = 0; i < 3; i++)
                {
                    SubassemblyXYZ[i] = br.ReadDouble();
                }
            }
        }

        /// <summary>
        /// Codes are lower-cased and joined with commas and no spaces, e.g. Top and Datum give
        /// "top,datum"; an empty list gives an empty string.
        /// </summary>
        public string GetCodesAsDelimitedString()
        {
            string codes = string.Empty;

            for (int i = 0; i < corridorCodes.Count; i++)
            {
                if (i != 0)
                { codes += ","; }

                codes += corridorCodes[i].ToLowerInvariant();
            }
            return codes;
        }

        /// <summary>
        /// Optional arrays that are null print a not-extracted note; the two required arrays are
        /// indexed directly and must be set.
        /// </summary>
        public string AsString()
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendFormat("   Is First Seq. Point   : {0}\n", this.IsFirstSequencePoint);
            sb.AppendFormat("   Is Con. Next In Seq.  : {0}\n", this.IsConnectedToNextInSequence);
            sb.AppendFormat("   Is Con. Prev In Seq.  : {0}\n", this.IsConnectedToPreviousInSequence);
            if (NormalToBaseline == null)
            {
                sb.Append("   Normal To Baseline    : (Available in API but not extracted)\n");
            }
            else
            {
                sb.AppendFormat("   Normal To Baseline    : {0}, {1}, {2}\n", NormalToBaseline[0], NormalToBaseline[1], NormalToBaseline[2]);
            }

            if (NormalToSubassembly == null)
            {
                sb.Append("   Normal To Subassembly : (Available in API but not extracted)\n");
            }
            else
            {
                sb.AppendFormat("   Normal To Subassembly : {0}, {1}, {2}\n", NormalToSubassembly[0], NormalToSubassembly[1], NormalToSubassembly[2]);
            }

            if (StationOffsetElevationToSubassembly == null)
            {
                sb.Append("   SOE To Subassembly    : (Available in API but not extracted)\n");
            }
            else
            {
                sb.AppendFormat("   SOE To Subassembly    : {0}, {1}, {2}\n", StationOffsetElevationToSubassembly[0], StationOffsetElevationToSubassembly[1], StationOffsetElevationToSubassembly[2]);
            }

            // Labelled only as XYZ, this line shows the subassembly-relative coordinates; the
            // baseline XYZ line comes after the baseline SOE line below.
            if (SubassemblyXYZ == null)
            {
                sb.Append("          XYZ            : (Available in API but not extracted)\n");
            }
            else
            {
                sb.AppendFormat("          XYZ            : {0}, {1}, {2}\n", SubassemblyXYZ[0], SubassemblyXYZ[1], SubassemblyXYZ[2]);
            }

            sb.AppendFormat("   SOE To Baseline       : {0}, {1}, {2}\n", StationOffsetElevationToBaseline[0], StationOffsetElevationToBaseline[1], StationOffsetElevationToBaseline[2]);
            sb.AppendFormat("          XYZ            : {0}, {1}, {2}\n", BaselineXYZ[0], BaselineXYZ[1], BaselineXYZ[2]);

            for (int i = 0; i < corridorCodes.Count; i++)
            {
                sb.AppendFormat("   [Code {0}] : {1}\n", i, corridorCodes[i]);
            }

            return sb.ToString();
        }

        private List<string> corridorCodes = new List<string>();
    }
}
