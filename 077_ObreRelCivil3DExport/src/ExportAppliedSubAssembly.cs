using System.Collections.Generic;
using System.IO;
using System.Text;
using ObreRel.Core.Geo;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    ///  Stores applied subassemblies for export.
    /// </summary>
    public class ExportAppliedSubAssembly : ExportElement
    {
        /// <summary>
        ///  Gets the export appliedsubassembly export element type.
        /// </summary>
        public override ExportElementType ElementType { get { return ExportElementType.C3DAppliedSubAssembly; } }

        /// <summary>
        ///  Gets the origin station offset elevation to baseline.
        /// </summary>
        public double[] OriginStationOffsetElevationToBaseline { get { return originStationOffsetElevationToBaseline; } }

        /// <summary>
        ///  Gets calculated links.
        /// </summary>
        public List<ExportCalculatedLink> CalculatedLinks { get { return calculatedLinks; } }

        /// <summary>
        ///  Gets calculated shapes.
        /// </summary>
        public List<ExportCalculatedShape> CalculatedShapes { get { return calculatedShapes; } }

        /// <summary>
        ///  Gets calculated points.
        /// </summary>
        public List<ExportCalculatedPoint> CalculatedPoints { get { return calculatedPoints; } }

        /// <summary>
        ///  Gets the corridor subassembly this applied subassemble is derived from.
        /// </summary>
        public ExportSubAssembly SubAssemblyDbEntity { get { return subAssemblyDbEntity; } }

        /// <summary>
        ///  Gets or sets id of the baseline this applied subassembly is hooked to.
        /// </summary>
        public int BaselineHookedToUniqueId { get { return baselineHookedToUniqueId; } set { baselineHookedToUniqueId = value; } }

        /// <summary>
        ///  Gets or sets baseline this applied subassemble is hooked to.
        /// </summary>
        public ExportBaseBaseLine BaselineHookedTo { get; set; }

        /// <summary>
        ///  Gets or sets u texture tiling.
        /// </summary>
        public double UTile { get { return uTile; } set { uTile = value; } }

        /// <summary>
        ///  Gets or sets v texture tiling.
        /// </summary>
        public double VTile { get { return vTile; } set { vTile = value; } }

        /// <summary>
        ///  Gets or sets material id in corridor.
        /// </summary>
        public int MaterialId { get; set; }

        /// <summary>
        ///  Gets or sets a value indicating whether it has an associated mapping match.
        /// </summary>
        public bool HasMappingMatch { get; set; }

        /// <summary>
        ///  Gets link sequence.
        /// </summary>
        public List<ExportCalculatedLink> LinkSequence { get { return linkSequence; } }

        /// <summary>
        ///  Gets a value indicating whether it has cyclic link sequence.
        /// </summary>
        public bool HasCyclicLinkSequence { get; private set; }

        /// <summary>
        ///  Gets or sets a value indicating whether it is left from baseline.
        /// </summary>
        public bool IsLeft { get; set; }

        /// <summary>
        ///  Gets link sequence length.
        /// </summary>
        public double LinkSequenceLength { get; private set; }

        /// <summary>
        ///  Gets calculated links within the specified corridor code.
        /// </summary>
        /// <param name="code">corridor styled code</param>
        /// <returns>calculated links within the specified corridor code</returns>
        public IList<ExportCalculatedLink> GetCalculatedLinks(string code)
        {
            // Collects, in link order, every calculated link tagged with the given code; an
            // unmatched or empty code yields an empty list, never null.
            List<ExportCalculatedLink> linksWithinCode = new List<ExportCalculatedLink>();
            for (int i = 0; i < calculatedLinks.Count; i++)
            {  //  look at each link
                if (calculatedLinks[i].HasCorridorCode(code))
                {  //  check if it is in the given corridor code
                    linksWithinCode.Add(calculatedLinks[i]);
                }
            }
            return linksWithinCode;
        }

        /// <summary>
        ///  Gets calculated links within the specified corridor code from calculated shapes.
        /// </summary>
        /// <param name="code">corridor styled code</param>
        /// <param name="fromShapes">get links from shapes or link repository</param>
        /// <returns>calculated links within the specified corridor code</returns>
        public IList<ExportCalculatedLink> GetCalculatedLinks(string code, bool fromShapes)
        {
            // With fromShapes false this is the same as the single-argument overload, which reads
            // the link list instead of the shapes.
            if (!fromShapes)
                return GetCalculatedLinks(code);

            // A link shared by two shapes is added once per shape, so the result can hold
            // duplicates.
            List<ExportCalculatedLink> linksWithinCode = new List<ExportCalculatedLink>();
            for (int i = 0; i < calculatedShapes.Count; i++)  //  look at each link
                for (int j = 0; j < calculatedShapes[i].CalculatedLinks.Count; j++)  //  check if it is in the given corridor code
                    if (calculatedShapes[i].CalculatedLinks[j].HasCorridorCode(code))
                        linksWithinCode.Add(calculatedShapes[i].CalculatedLinks[j]);
            return linksWithinCode;
        }

        /// <summary>
        ///  Prepare links for meshing first by setting proper meshing flags and determining if link mesh to left or right.
        /// </summary>
        /// <param name="code">corridor styled code</param>
        public void PrepareForLinkMeshing(string code)
        {
            // With no links there is nothing to mark, and IsLeft keeps whatever value it had
            // before.
            if (calculatedLinks.Count <= 0) return;
            // Side is judged from the baseline offset of the first link's two points only: if
            // either offset is negative, the whole applied subassembly counts as left; a zero
            // offset does not count as left.
            if (((calculatedLinks[0].CalculatedPoints[0].StationOffsetElevationToBaseline[1]) < 0.0) ||
                ((calculatedLinks[0].CalculatedPoints[1].StationOffsetElevationToBaseline[1]) < 0.0))
            {  //  is left meshing?
                IsLeft = true;
            }

            // Every link is reset here, so a later GenerateLinkSequence starts with no point
            // marked as connected or as the first point.
            for (int i = 0; i < calculatedLinks.Count; i++)  //  set link meshing flags
            {
                ExportCalculatedLink link = calculatedLinks[i];

                // OriginalIndex records the position in calculatedLinks before any reordering into
                // a sequence.
                link.OriginalIndex = i;
                link.CalculatedPoints[0].IsConnectedToNextInSequence = false;
                link.CalculatedPoints[1].IsConnectedToNextInSequence = false;
                link.CalculatedPoints[0].IsConnectedToPreviousInSequence = false;
                link.CalculatedPoints[1].IsConnectedToPreviousInSequence = false;
                link.CalculatedPoints[0].IsFirstSequencePoint = false;
                link.CalculatedPoints[1].IsFirstSequencePoint = false;

                // NoFace is cleared and then set again from the given code, so a link excluded by
                // an earlier call takes part again when the code now matches.
                link.HasGeneratedFace = false;
                link.NoFace = false;
                // Links outside the code, or with duplicate points, take no part in the sequence
                // search or the meshing.
                if (!link.HasCorridorCode(code) || link.HasDuplicatePoints)
                {
                    link.NoFace = true;
                }
            }
        }

        /// <summary>
        ///  Find link in sequence finder for meshing by baseline xyz coords.
        /// </summary>
        /// <param name="point">point to reference</param>
        /// <returns>raw sequence calculated link</returns>
        private RawSequenceCalculatedLink FindSequenceLinkWithBaselineXYZ(ExportCalculatedPoint point)
        {
            // Matching uses exact floating-point equality on baseline XYZ, so links join only
            // where their endpoints are bit-for-bit identical.
            double px = point.BaselineXYZ[0];
            double py = point.BaselineXYZ[1];
            double pz = point.BaselineXYZ[2];

            for (int i = 0; i < calculatedLinks.Count; i++)
            {
                // Skip is how the caller hides the link it is searching from, so a link never
                // matches its own endpoint.
                if (!calculatedLinks[i].NoFace && !calculatedLinks[i].Skip)
                    for (int j = 0; j < calculatedLinks[i].CalculatedPoints.Count; j++)
                        if ((calculatedLinks[i].CalculatedPoints[j].BaselineXYZ[0] == px) &&
                            (calculatedLinks[i].CalculatedPoints[j].BaselineXYZ[1] == py) &&
                            (calculatedLinks[i].CalculatedPoints[j].BaselineXYZ[2] == pz))
                        {
                            // Returns the first match in list order; if three links meet at one
                            // point, the later ones are never found.
                            return new RawSequenceCalculatedLink(calculatedLinks[i], calculatedLinks[i].CalculatedPoints[j], j);
                        }
            }
            return null;
        }

        /// <summary>
        ///  Get the distance from baseline using SOE to subassembly.
        /// </summary>
        /// <param name="point">provided point</param>
        /// <returns>distance from baseline</returns>
        private static double DistanceFromSubAssemblyOrigin(ExportCalculatedPoint point)
        {
            // Only offset and elevation count; station is left out, so this is the 2D distance
            // within the cross section. For example, offset 3 and elevation 4 give 5.
            return System.Math.Sqrt((point.StationOffsetElevationToSubassembly[1] * point.StationOffsetElevationToSubassembly[1]) +
                                    (point.StationOffsetElevationToSubassembly[2] * point.StationOffsetElevationToSubassembly[2]));
        }

        /// <summary>
        ///  Find first face of link sequence that is closest to subassembly origin.
        /// </summary>
        /// <returns>first link face in the sequence</returns>
        private ExportCalculatedLink FindSequenceFirstFaceLinkClosestToSubAssemblyOrigin()
        {
            // A link goes on this list when one of its endpoints has no neighbour; point A is
            // checked before point B, so each link is listed at most once.
            List<RawSequenceCalculatedLink> facesWith2OpenPoints = new List<RawSequenceCalculatedLink>();

            for (int i = 0; i < calculatedLinks.Count; i++)  //  look for potential link faces
            {
                if (!calculatedLinks[i].NoFace)
                {
                    ExportCalculatedPoint pointA = calculatedLinks[i].CalculatedPoints[0];
                    ExportCalculatedPoint pointB = calculatedLinks[i].CalculatedPoints[1];

                    if (!pointA.IsConnectedToNextInSequence && !pointA.IsConnectedToPreviousInSequence)
                        facesWith2OpenPoints.Add(new RawSequenceCalculatedLink(calculatedLinks[i], pointA, 0));
                    else if (!pointB.IsConnectedToNextInSequence && !pointB.IsConnectedToPreviousInSequence)
                        facesWith2OpenPoints.Add(new RawSequenceCalculatedLink(calculatedLinks[i], pointB, 1));
                }
            }
            // An open chain has exactly two such end links; any other count means the chain is not
            // a single open run, and null is returned.
            if (facesWith2OpenPoints.Count != 2)
                return null;

            for (int i = 0; i < facesWith2OpenPoints.Count; i++)  //  compare which open point has shortest distance from subassembly origin
                facesWith2OpenPoints[i].DistanceFromSubAssemblyOrigin = DistanceFromSubAssemblyOrigin(facesWith2OpenPoints[i].Point);

            // On a tie in distance, the first end found in list order becomes the start.
            if (facesWith2OpenPoints[0].DistanceFromSubAssemblyOrigin <= facesWith2OpenPoints[1].DistanceFromSubAssemblyOrigin)
            {
                facesWith2OpenPoints[0].Point.IsFirstSequencePoint = true;  //  flag first point
                return facesWith2OpenPoints[0].Link;
            }
            
            facesWith2OpenPoints[1].Point.IsFirstSequencePoint = true;  //  flag first point
            return facesWith2OpenPoints[1].Link;
        }

        /// <summary>
        ///  Find first face of link sequence that is closest to subassembly origin within a cyclic link sequence.
        /// </summary>
        /// <returns>first link face in the sequence</returns>
        private ExportCalculatedLink FindCyclicFirstFaceLinkClosestToSubAssemblyOrigin()
        {
            // Every point of every face link goes into this list, so a link appears once per
            // point.
            List<RawSequenceCalculatedLink> rawListCalcPoints = new List<RawSequenceCalculatedLink>();

            for (int i = 0; i < calculatedLinks.Count; i++)  //  look for link faces
            {
                if (!calculatedLinks[i].NoFace)
                {
                    for (int j = 0; j < calculatedLinks[i].CalculatedPoints.Count; j++)
                        rawListCalcPoints.Add(new RawSequenceCalculatedLink(calculatedLinks[i], calculatedLinks[i].CalculatedPoints[j], j, DistanceFromSubAssemblyOrigin(calculatedLinks[i].CalculatedPoints[j])));
                }
            }

            double[] distCheck = new double[rawListCalcPoints.Count];

            for (int i = 0; i < rawListCalcPoints.Count; i++)  //  get distance from origin
                distCheck[i] = rawListCalcPoints[i].DistanceFromSubAssemblyOrigin;

            // Sorting a copy just gives the smallest distance; the loop below then returns the
            // first link in list order that holds a point at that distance.
            System.Array.Sort(distCheck);  //  find shortest one from subassembly origin

            for (int i = 0; i < rawListCalcPoints.Count; i++)
                if (rawListCalcPoints[i].DistanceFromSubAssemblyOrigin == distCheck[0])
                    return rawListCalcPoints[i].Link;

            // Only reached when no link has a face.
            return null;
        }

        /// <summary>
        ///  Gets the first link sequence found.
        /// </summary>
        /// <returns>generated a link sequence?</returns>
        public bool GenerateLinkSequence()
        {
            // The base link is the first face link, and the chain grows from it in both
            // directions.
            int linkCount = 0;
            ExportCalculatedLink baseLink = null;
            for (int i = 0; i < calculatedLinks.Count; i++)  //  count valid links and get a base link
            {
                if (!calculatedLinks[i].NoFace)
                {
                    linkCount++;
                    if (baseLink == null)
                        baseLink = calculatedLinks[i];
                }
            }
            // One face link or none cannot form a sequence.
            if (linkCount <= 1)  //  1 or less valid links
                return false;

            ExportCalculatedLink searchNode = baseLink;
            searchNode.Skip = true;  //  ignore base link from searches
            RawSequenceCalculatedLink result;
            // First walk forwards: from each link's point 1, find a link with a matching point and
            // join it as the next link.
            while (true)  //  material slot ends don't match will cause a cyclic link sequence (with cross sections)
            {  //  search endpoint A
                result = FindSequenceLinkWithBaselineXYZ(searchNode.CalculatedPoints[1]);

                // Skip is cleared once the search from a node is done, so the base link can be
                // found again when a cycle closes on it.
                searchNode.Skip = false;
                // Stopping when the found link already has a previous link ends the walk when a
                // loop closes back on itself, so it cannot run forever.
                if (result == null || result.Link.PreviousLinkInSequence != null)  //  no more or link sequence has overlap
                    break;
                
                result.Link.PreviousLinkInSequence = searchNode;
                result.Point.IsConnectedToPreviousInSequence = true;
                searchNode.CalculatedPoints[1].IsConnectedToNextInSequence = true;
                searchNode.NextLinkInSequence = result.Link;
                searchNode = result.Link;
                searchNode.Skip = true;        
            }

            // Second walk backwards from the base link's point 0, joining previous links in the
            // same way.
            searchNode = baseLink;
            searchNode.Skip = true;  //  ignore base link from searches
            while (true)
            {  //  search endpoint B
                result = FindSequenceLinkWithBaselineXYZ(searchNode.CalculatedPoints[0]);

                searchNode.Skip = false;
                if (result == null || result.Link.NextLinkInSequence != null)  //  no more or link sequence has overlap
                    break;

                result.Link.NextLinkInSequence = searchNode;
                result.Point.IsConnectedToNextInSequence = true;
                searchNode.CalculatedPoints[0].IsConnectedToPreviousInSequence = true;
                searchNode.PreviousLinkInSequence = result.Link;
                searchNode = result.Link;
                searchNode.Skip = true;
            }

            // An open chain leaves exactly two missing neighbour slots (one at each end); a closed
            // loop leaves none. Any other count means the chain branches or broke apart.
            int numNextInSequence = 0;
            int numPreviousInSequence = 0;
            int fullyOverlappedLimit = 0;
            for (int i = 0; i < calculatedLinks.Count; i++)  //  check if link sequence is viable
            {
                if (!calculatedLinks[i].NoFace)
                {
                    if (calculatedLinks[i].NextLinkInSequence == null)
                        fullyOverlappedLimit++;
                    else
                        numNextInSequence++;

                    if (calculatedLinks[i].PreviousLinkInSequence == null)
                        fullyOverlappedLimit++;
                    else
                        numPreviousInSequence++;
                }
            }
            if (fullyOverlappedLimit == 1 || fullyOverlappedLimit > 2)  //  fully overlapped limit is invalid
                return false;

            // createSequence stays true unless every face link is on the single chain. For
            // example, with 5 links: open means 4 next and 4 previous; closed means 5 and 5.
            bool createSequence = true;
            if (fullyOverlappedLimit == 2)
            {  //  fully cyclic links sequence that connects origin to termini
                if ((numNextInSequence == numPreviousInSequence) && (linkCount == numNextInSequence + 1))
                    createSequence = false;
            }
            else if (fullyOverlappedLimit == 0)
            {  //  full cyclic link sequence that doesn't connect origin to termini
                if ((numNextInSequence == numPreviousInSequence) && (linkCount == numNextInSequence))
                    createSequence = false;
            }
            
            // The inverted flag means: return false when the links are not all in one chain.
            if (createSequence)  //  does link sequence actually qualify for meshing hints
                return false;

            ExportCalculatedLink firstLink = null;
            if (fullyOverlappedLimit == 2)
            {  //  open link sequence starts at the root link closest to origin
                firstLink = FindSequenceFirstFaceLinkClosestToSubAssemblyOrigin();
                HasCyclicLinkSequence = false;  //  link sequence is not cyclic
            }
            else if (fullyOverlappedLimit == 0)
            {  //  cyclic link sequence starts at the root link closest to origin
                firstLink = FindCyclicFirstFaceLinkClosestToSubAssemblyOrigin();
                HasCyclicLinkSequence = true;  //  link sequence is cyclic
            }

            if (firstLink == null)
                return false;

            // Marking the first link as Skip stops the collection loop once a cyclic chain returns
            // to its start.
            firstLink.Skip = true;
            linkSequence.Clear();
            searchNode = firstLink;
            while (true)
            {
                linkSequence.Add(searchNode);
                // An open chain ends at a null next link; a cyclic one ends when the next link is
                // the flagged first link.
                if ((searchNode.NextLinkInSequence == null) || (searchNode.NextLinkInSequence.Skip))
                    break;  //  link sequence ended
                ExportCalculatedLink ecl = searchNode.NextLinkInSequence;  //  build link sequence
				searchNode = ecl;
            }
            // Skip is cleared so later searches can see this link again.
            firstLink.Skip = false;

            // The total is the sum of straight-line baseline XYZ link lengths; for example, links
            // of 3 and 4 units give 7.
            LinkSequenceLength = 0;
            for (int i = 0; i < linkSequence.Count; i++)  //  compute link sequence length
            {
                GeoVector3D linkVector = new GeoVector3D(linkSequence[i].CalculatedPoints[0].BaselineXYZ[0] - linkSequence[i].CalculatedPoints[1].BaselineXYZ[0],
                                                         linkSequence[i].CalculatedPoints[0].BaselineXYZ[1] - linkSequence[i].CalculatedPoints[1].BaselineXYZ[1],
                                                         linkSequence[i].CalculatedPoints[0].BaselineXYZ[2] - linkSequence[i].CalculatedPoints[1].BaselineXYZ[2]);
                LinkSequenceLength += linkVector.Length();
            }

            return true;
        }

        /// <summary>
        ///  Write object.
        /// </summary>
        /// <param name="bw">binary writer</param>
        public override void Write(BinaryWriter bw)
        {
            // The field order here must match Read exactly, since the format has no field tags.
            WriteBinString(bw, ElementType.ToString());  //  write export element type
            WriteElementData(bw);  //  write element
            bw.Write(uTile);
            bw.Write(vTile);
            bw.Write(MaterialId);
            bw.Write(HasMappingMatch);
            bw.Write(originStationOffsetElevationToBaseline[0]);
            bw.Write(originStationOffsetElevationToBaseline[1]);
            bw.Write(originStationOffsetElevationToBaseline[2]);
            bw.Write(calculatedLinks.Count);
            for (int i = 0; i < calculatedLinks.Count; i++)
                calculatedLinks[i].Write(bw);
            bw.Write(calculatedPoints.Count);
            for (int i = 0; i < calculatedPoints.Count; i++)
                calculatedPoints[i].Write(bw);
            bw.Write(calculatedShapes.Count);
            for (int i = 0; i < calculatedShapes.Count; i++)
                calculatedShapes[i].Write(bw);
            bw.Write(baselineHookedToUniqueId);
            subAssemblyDbEntity.Write(bw);
        }

        /// <summary>
        ///  Read object.
        /// </summary>
        /// <param name="br">binary reader</param>
        public override void Read(BinaryReader br)
        {
            // The type string is read and thrown away; the caller has already used it to choose
            // this class.
            ReadBinString(br);  //  read export element type
            ReadElementData(br);
            uTile = br.ReadDouble();
            vTile = br.ReadDouble();
            MaterialId = br.ReadInt32();
            HasMappingMatch = br.ReadBoolean();
            originStationOffsetElevationToBaseline[0] = br.ReadDouble();
            originStationOffsetElevationToBaseline[1] = br.ReadDouble();
            originStationOffsetElevationToBaseline[2] = br.ReadDouble();
            // Each collection is stored as an Int32 count followed by its items, in the order
            // links, points, shapes.
            int totalSize = br.ReadInt32();
            for (int i = 0; i < totalSize; i++)
            {
                ExportCalculatedLink link = new ExportCalculatedLink();
                link.Read(br);
                calculatedLinks.Add(link);
            }
            totalSize = br.ReadInt32();
            for (int i = 0; i < totalSize; i++)
            {
                ExportCalculatedPoint point = new ExportCalculatedPoint();
                point.Read(br);
                calculatedPoints.Add(point);
            }
            totalSize = br.ReadInt32();
            for (int i = 0; i < totalSize; i++)
            {
                ExportCalculatedShape shape = new ExportCalculatedShape();
                shape.Read(br);
                calculatedShapes.Add(shape);
            }
            baselineHookedToUniqueId = br.ReadInt32();
            // The subassembly entity is read into the existing instance, so Read assumes a freshly
            // built object.
            subAssemblyDbEntity.Read(br);
        }

        /// <summary>
        ///  Returns a string representation of the class.
        /// </summary>
        /// <returns>class as a string</returns>
        public override string AsString()
        {
            StringBuilder str = new StringBuilder();
            str.Append(base.AsString());
            str.AppendFormat("Is Left                  : {0}\n", IsLeft);
            str.Append("Baseline Hooked To       : (present in IAecc and covered reference Export)\n");
            str.AppendFormat("Baseline Hooked To ID    : {0}\n", baselineHookedToUniqueId);
            str.AppendFormat("Calculated Links Count   : {0}\n", calculatedLinks.Count);
            str.AppendFormat("Calculated Shapes Count  : {0}\n", calculatedShapes.Count);
            str.AppendFormat("Calculated Points Count  : {0}\n", calculatedPoints.Count);
            str.AppendFormat("Origin SOE To Baseline   : {0}, {1}, {2}\n", originStationOffsetElevationToBaseline[0], originStationOffsetElevationToBaseline[1], originStationOffsetElevationToBaseline[2]);
            str.AppendFormat("U Tile                   : {0}\n", uTile);
            str.AppendFormat("V Tile                   : {0}\n", vTile);
            str.AppendFormat("Material ID              : {0}\n", MaterialId);
            str.AppendFormat("Has Mapping Match        : {0}\n", HasMappingMatch);
            // The sequence data is only in memory and is not written out, so after a read it shows
            // as empty.
            str.AppendFormat("Num Links in Sequence    : {0}\n", linkSequence.Count);
            str.AppendFormat("Has Cyclic Link Sequence : {0}\n", HasCyclicLinkSequence);
            str.AppendFormat("Link Sequence Length     : {0}\n", LinkSequenceLength);

            str.AppendFormat("\n--- Calculated Points ---\n");
            for (int i = 0; i < calculatedPoints.Count; i++)
            {
                str.AppendFormat("[{0}]\n", i);
                str.Append(calculatedPoints[i].AsString());
            }
            return str.ToString();
        }

        /// <summary>
        ///  Origin location in station, offset, elevation to baseline.
        /// </summary>
        private readonly double[] originStationOffsetElevationToBaseline = new double[3];

        /// <summary>
        ///  Calculated links of an ExportAppliedSubAssembly object.
        /// </summary>
        private readonly List<ExportCalculatedLink> calculatedLinks = new List<ExportCalculatedLink>();

        /// <summary>
        ///  Calculated shapes of an ExportAppliedSubAssembly object.
        /// </summary>
        private readonly List<ExportCalculatedShape> calculatedShapes = new List<ExportCalculatedShape>();

        /// <summary>
        ///  Calculated points of an ExportAppliedSubAssembly object.
        /// </summary>
        private readonly List<ExportCalculatedPoint> calculatedPoints = new List<ExportCalculatedPoint>();

        /// <summary>
        ///  Corridor subassembly entity of an ExportAppliedSubAssembly object.
        /// </summary>
        private readonly ExportSubAssembly subAssemblyDbEntity = new ExportSubAssembly();

        /// <summary>
        ///  Civil 3D unique ID for the hooked baseline of an ExportAppliedSubAssembly object.
        /// </summary>
        private int baselineHookedToUniqueId = -1;

        /// <summary>
        ///  Texture mapping u-tiling for an ExportAppliedSubAssembly object.
        /// </summary>
        private double uTile = 1.0;

        /// <summary>
        ///  Texture mapping v-tiling for an ExportAppliedSubAssembly object.
        /// </summary>
        private double vTile = 1.0;

        /// <summary>
        ///  Calculated links sequence of an ExportAppliedSubAssembly object.
        /// </summary>
        private readonly List<ExportCalculatedLink> linkSequence = new List<ExportCalculatedLink>();
    }
}
