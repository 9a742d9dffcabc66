/*
 * Serializes two nested containers of exported corridor feature lines. ExportFeatureLinesCol holds
 * optional code names plus a list of ExportFeatureLines, and each ExportFeatureLines holds one
 * code-info record plus its ExportFeatureLine items. Both Write methods emit the element type
 * name, then the base element data, then their own count-prefixed contents, and each Read consumes
 * the identical sequence after discarding the type name. The outer Write calls each inner Write in
 * list order and the outer Read builds inner objects the same way, so the two layers must keep
 * matching layouts. AsString on both gives summary text with counts rather than every line.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

using QuadatorDbEnt           = Autodesk.AutoCAD.DatabaseServices;

using AecRoadway          = Autodesk.AECC.Interop.Roadway;

using ObreRel.Core.Geo.v3.Math;


using ObreRel.Civil3D.Export.Resources;

namespace ObreRel.Civil3D.Export
{
    // This class is a bit misleading. It actually represents an ExportFeatureLinesCol
    // which is a collection of featurelines based on the featurelinecode.
    // This is necessary to do because multiple featurelines can share the sam
    // featurelinecode. Think of it as just holding those featurelinecode's
    // featurelines together.
    public class ExportFeatureLinesCol : ExportElement
    {
        #region ExportElement
        public override ExportElementType ElementType { get { return ExportElementType.C3DFeatureLinesCol; } }
        #endregion

        public String[] CodeNames { get; set; }

        public List<ExportFeatureLines> FeatureLines { get { return this.featureLines; } }
        readonly List<ExportFeatureLines> featureLines = new List<ExportFeatureLines>();

        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, this.ElementType.ToString());
            WriteElementData(bw);

            // A null array is written as count 0, so the stream always has a count here for Read
            // to consume.
            if(CodeNames == null)
            {
                Int32 v = 0;
                bw.Write(v);
            }
            else
            {
                bw.Write(CodeNames.Length);
                for (Int32 i = 0; i < CodeNames.Length; i++)
                {
                    WriteBinString(bw, CodeNames[i]);
                }
            }

            // Each inner ExportFeatureLines writes its own type name and base data, so the inner
            // records follow the code names as self-contained blocks.
            bw.Write(this.featureLines.Count);
            for (Int32 i = 0; i < this.featureLines.Count; i++)
            {
                this.featureLines[i].Write(bw);
            }
        }

        public override void Read(BinaryReader br)
        {
            ReadBinString(br); // skip element type
            ReadElementData(br);

            Int32 count = br.ReadInt32();
            // A zero count, which comes from either a null or an empty array at write time, leaves
            // CodeNames as null rather than an empty array.
            if(count > 0)
            {
                CodeNames = new string[count];
                for (Int32 i = 0; i < count; i++)
                {
                    CodeNames[i] = ReadBinString(br);
                }
            }

            // The second count is read even when no code names were present, because Write always
            // emits it.
            count = br.ReadInt32();
            for (Int32 i = 0; i < count; i++)
            {
                ExportFeatureLines ExportFeatureLines = new ExportFeatureLines();
                ExportFeatureLines.Read(br);
                this.featureLines.Add(ExportFeatureLines);
            }
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append(base.AsString());
            sb.AppendFormat("FeatureLines Count : {0}\n", this.featureLines.Count);

            // CodeNames needs this null check because nothing here initializes it, and Read leaves
            // it unset when the stored count is zero. The feature lines themselves are only
            // counted, not printed.
            if (CodeNames != null)
            {
                sb.AppendFormat("CodeNames Count    : {0}\n", CodeNames.Length);
                sb.AppendFormat("\n--- Code Names ---\n");
                for (int i = 0; i < CodeNames.Length; i++)
                {
                    sb.AppendFormat("[{0}] : {1}\n", i, CodeNames[i]);
                }
            }
            else
            {
                sb.Append("CodeNames Count    : NULL\n");
            }

            return sb.ToString();
        }
    }

    // This class is a bit misleading. It actually represents featurelines
    // that share a pointcode. Use ExportFeatureLinesCol to hold all of these
    // groups for one corridor section.
    // See comment for ExportFeatureLinesCol
    public class ExportFeatureLines : ExportElement
    {
        #region ExportElement
        public override ExportElementType ElementType { get { return ExportElementType.C3DFeatureLines; } }
        #endregion

        public ExportFeatureLineCodeInfo FeatureLineCodeInfo { get { return this.featureLineCodeInfo; } }
        /// <summary>
        /// The code info object is created with the element and never replaced. Read fills this
        /// same instance in place.
        /// </summary>
        readonly ExportFeatureLineCodeInfo featureLineCodeInfo = new ExportFeatureLineCodeInfo();

        public List<ExportFeatureLine> FeatureLines { get { return this.featureLines; } }
        readonly List<ExportFeatureLine> featureLines = new List<ExportFeatureLine>();

        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, this.ElementType.ToString());
            WriteElementData(bw);

            // The code info block comes before the line count, and Read must take it first, in the
            // same position.
            this.featureLineCodeInfo.Write(bw);
            bw.Write(this.featureLines.Count);
            for (Int32 i = 0; i < this.featureLines.Count; i++)
            {
                this.featureLines[i].Write(bw);
            }
        }

        public override void Read(BinaryReader br)
        {
            ReadBinString(br); // skip element type
            ReadElementData(br);

            this.featureLineCodeInfo.Read(br);
            // Lines are read after the code info and appended, so a fresh element reads back the
            // stored lines in their stored order.
            Int32 count = br.ReadInt32();
            for (Int32 i = 0; i < count; i++)
            {
                ExportFeatureLine featureLine = new ExportFeatureLine();
                featureLine.Read(br);
                this.featureLines.Add(featureLine);
            }
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            
            sb.Append(base.AsString());
            // The output shows the code info's name and connect and draw flags plus the line
            // count. The individual lines are not listed.
            sb.AppendFormat("Code Info Name       : {0}\n", this.featureLineCodeInfo.CodeName);
            sb.AppendFormat("Code Info Is Connect : {0}\n", this.featureLineCodeInfo.IsConnect);
            sb.AppendFormat("Code Info Is Drawn   : {0}\n", this.featureLineCodeInfo.IsDraw);
            sb.AppendFormat("Featurelines Count   : {0}\n", this.featureLines.Count);

            return sb.ToString();
        }
    }
}
