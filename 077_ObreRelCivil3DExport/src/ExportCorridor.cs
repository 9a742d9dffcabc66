/*
 * Turns a corridor's baselines and regions into strips and prepares them for meshing and material
 * mapping. GenerateStrips drives a fixed sequence: build a strip per baseline region and per
 * offset baseline in that region, chain strips of the same baseline and offset index across
 * consecutive regions, extend featurelines over region gaps, group them, assign materials through
 * a SurfaceMaterialMatcher, build link strips, and add filler faces where a strip starts beyond
 * the previous region's end. Each step reads what earlier steps set on the strips, such as
 * NextStrip, PreviousStrip and the raw featurelines, so the order matters. Only the style name,
 * triangle length, code infos and baselines are serialized.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;

using ObreRel.Data.Vesper;

namespace ObreRel.Civil3D.Export
{
	/// <summary>
	/// Summary description for C3DCorridor.
	/// </summary>
	[Serializable]
	public class ExportCorridor : ExportElement
	{
        private List<ExportFeatureLineCodeInfo> codeInfos = new List<ExportFeatureLineCodeInfo>();
        private List<ExportBaseLine> baseLines = new List<ExportBaseLine>();
        /// <summary>
        /// Rebuilt from scratch by every GenerateStrips call and never serialized.
        /// </summary>
        private List<ExportCorridorStrip> strips = new List<ExportCorridorStrip>();
        /// <summary>
        /// Filled by GenerateLinkSequences with names of subassemblies that had a class material
        /// match but whose link sequence could not be built; GenerateStrips clears strips but not
        /// this list, so repeated calls append again.
        /// </summary>
        private List<string> brokenSequenceSubAssemblyNames = new List<string>();

        public override ExportElementType ElementType
        {
            get { return ExportElementType.C3DCorridor; }
        }

        public string CodeSetStyleName { get; set; }
        public double MaxTriangleSideLength { get; set; }

        public List<ExportFeatureLineCodeInfo> CodeInfos
        {
            get { return codeInfos; }
        }

        public List<ExportBaseLine> BaseLines
        {
            get { return baseLines; }
        }

        public List<ExportCorridorStrip> Strips
        {
            get { return strips; }
        }

        public List<string> BrokenSequenceSubAssemblyNames
        {
            get { return brokenSequenceSubAssemblyNames; }
        }

        #region Class Methods

        public ExportCorridor()
        {
        }

        public ExportCorridor(string name, string handle, string description, string layerName)
            : base(name, handle, description, layerName)
        {
        }

        /// <summary>
        /// corridorCode is passed on to featureline generation and link meshing, and
        /// materialMatcher supplies subassembly and link materials. Because strips are cleared
        /// first, the method can run again after baselines change.
        /// </summary>
        public void GenerateStrips(string corridorCode, SurfaceMaterialMatcher materialMatcher)
        {
            // Strips are added in baseline, region, then offset order, the baseline's own strip
            // carrying offset index -1; one baseline with two regions, each holding one offset
            // baseline, gives (0,0,-1), (0,0,0), (0,1,-1), (0,1,0).
            strips.Clear();

            // Generate Strips
            for (int i = 0; i < baseLines.Count; i++)
            {
                // Upstream Direction : Region 0 - N, OffsetBaselines 0 - N
                for (int j = 0; j < baseLines[i].Regions.Count; j++)
                {
                    // Strip from baseline <-- region
                    strips.Add(new ExportCorridorStrip(baseLines[i], baseLines[i].Regions[j], i, j, -1, this));

                    // Strips from offset baselines <-- region
                    for (int k = 0; k < baseLines[i].Regions[j].OffsetBaselines.BaseBaseLines.Count; k++)
                    {
                        // Strips from offset baselines
                        strips.Add(new ExportCorridorStrip(baseLines[i].Regions[j].OffsetBaselines.BaseBaseLines[k], baseLines[i].Regions[j], i, j, k, this));
                    }
                }
            }


            // Generate the Next and Previous relationships for each Strip
            GenerateStripDoubleLinkedList();


            // Generate basic featureline linkstrips per strip
            for (int i = 0; i < strips.Count; i++)
            {
                // Empty strips get no featureline data, and the later steps test IsEmpty before
                // relying on it.
                if (!strips[i].IsEmpty)
                    strips[i].GenerateFeaturelineData(corridorCode);
            }

            // Augment featureline data
            AugmentFeaturelineData(true);
            // The pass that also requires the bare class name runs first, so those pairings are
            // made and flagged connected before the looser pass that compares only point code and
            // side.
            AugmentFeaturelineData(false);

            // Generate featureline groups per strip
            for (int i = 0; i < strips.Count; i++)
            {
                // Grouping runs after both augmentation passes, so it sees the points prepended
                // across region boundaries.
                if (!strips[i].IsEmpty)
                    strips[i].GenerateFeatureLineGroups();
            }

            // Generate Link Sequences
            GenerateLinkSequences(corridorCode, materialMatcher);

            // Generate Link Strips: Link Mapping Support
            GenerateLinkStrips();

            // Augment Mesh Data
            AugmentCorridorMeshData();
        }

        /// <summary>
        /// Links each strip to the strip with the same baseline and offset index in the next
        /// region, setting both directions; in the example above (0,0,0) gets (0,1,0) as next.
        /// Strips in a baseline's last region keep a null NextStrip, and an offset index with no
        /// counterpart in the next region stays unlinked.
        /// </summary>
        private void GenerateStripDoubleLinkedList()
        {
            for (int i = 0; i < strips.Count; i++)
            {
                ExportCorridorStrip thisStrip = strips[i];
                int nextRegionIndex = thisStrip.RegionIndex + 1;

                ExportCorridorStrip foundStrip = FindStrip(thisStrip.BaseLineIndex, nextRegionIndex, thisStrip.OffsetBaseLineIndex);
                if (foundStrip != null)
                {
                    thisStrip.NextStrip = foundStrip;
                    foundStrip.PreviousStrip = thisStrip;
                }
            }
        }

        /// <summary>
        /// Linear search returning the first strip whose three indices all match, or null; it is
        /// called once per strip, so linking costs grow with the square of the strip count.
        /// </summary>
        private ExportCorridorStrip FindStrip(int baseLineIndex, int regionIndex, int offsetBaseLineIndex)
        {
            for (int i = 0; i < strips.Count; i++)
            {
                if (strips[i].BaseLineIndex == baseLineIndex &&
                    strips[i].RegionIndex == regionIndex &&
                    strips[i].OffsetBaseLineIndex == offsetBaseLineIndex)
                    return strips[i];
            }
            return null;
        }

        /// <summary>
        /// For each strip whose previous strip is non-empty, prepends to a raw featureline the last
        /// point of a matching featureline from the previous strip, bridging the station gap at the
        /// region boundary. matchClassName selects whether the bare class name must match besides
        /// point code and side.
        /// </summary>
        private void AugmentFeaturelineData(bool matchClassName)
        {
            for (int i = 0; i < strips.Count; i++)
            {
                // Take care only of previously modeled strips
                if (strips[i].PreviousStrip != null &&
                    !strips[i].PreviousStrip.IsEmpty &&
                    !strips[i].IsEmpty)
                {
                    // The previous region's end station is the reference for detecting a gap.
                    double previousEndStation = strips[i].PreviousStrip.Region.EndStation;

                    // For any featurelines of this strip that start at station index 0,
                    // search the previous strip for a featureline with the same pointcode,
                    // that is not yet connected to next

                    for (int j = 0; j < strips[i].RawFeatureLines.Count; j++)
                    {
                        RawFeatureLine rawFeatureLine = strips[i].RawFeatureLines[j];

                        if (rawFeatureLine.DuplicateReference != null)
                            continue;

                        RawFeatureLinePoint firstPoint = rawFeatureLine.Points[0];
                        // A gap exists only when the first point has station index 0 and its
                        // baseline station lies beyond the previous region's end; with a previous
                        // end of 100.0, a first point at 100.5 qualifies while one at 100.0 does
                        // not.
                        if (firstPoint.StationIndex == 0 && firstPoint.Point.StationOffsetElevationToBaseline[0] > previousEndStation)
                        {
                            RawFeatureLine nextRawFeatureLine;
                            if (matchClassName)
                                nextRawFeatureLine = strips[i].PreviousStrip.FindUnconnectedToNextRawFeatureLine(rawFeatureLine.PointCode, rawFeatureLine.BareClassName, rawFeatureLine.IsLeft);
                            else
                                nextRawFeatureLine = strips[i].PreviousStrip.FindUnconnectedToNextRawFeatureLine(rawFeatureLine.PointCode, rawFeatureLine.IsLeft);

                            if (nextRawFeatureLine != null)
                            {
                                // The previous featureline's last point becomes the new first
                                // point, created with 0 as its first argument and a reference back
                                // to that featureline and strip, and both ends are flagged as
                                // connected.
                                RawFeatureLinePoint lastPoint = nextRawFeatureLine.Points[nextRawFeatureLine.Points.Count - 1];
                                RawFeatureLinePoint newPoint = new RawFeatureLinePoint(0, lastPoint.LinkIndex, lastPoint.PointIndex,
                                    lastPoint.Point, nextRawFeatureLine, strips[i].PreviousStrip);
                                rawFeatureLine.Points.Insert(0, newPoint);
                                rawFeatureLine.IsConnectedToPrevious = true;
                                nextRawFeatureLine.IsConnectedToNext = true;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds filler faces between the last cross section of the previous strip and the first
        /// cross section of this strip when this strip's first face link starts beyond the previous
        /// region's end. Links are paired in up to five passes, each with looser matching, until
        /// the number of pairs equals the smaller of the two sections' face link counts.
        /// </summary>
        private void AugmentCorridorMeshData()
        {
            for (int i = 0; i < strips.Count; i++)
            {
                ExportCorridorStrip thisStrip = strips[i];

                // Take care only for strips with a previous strip
                if (thisStrip.PreviousStrip != null)
                {
                    ExportCorridorStrip previousStrip = thisStrip.PreviousStrip;

                    // Take care only of previously modeled strips
                    if (previousStrip.IsEmpty || thisStrip.IsEmpty)
                        continue;

                    double previousEndStation = previousStrip.Region.EndStation;

                    // Even not modelled, strip region maybe present with sections,
                    // which have maybe older station regions than the end station
                    // of the previous, so no special augmenting around transition, for this...

                    ExportCalculatedLink linkInfo = thisStrip.GetFirstFaceGeneratingLink();
                    // A strip with no face-generating link has nothing to connect.
                    if (linkInfo == null)
                        continue;

                    // Uses the subassembly station of the link's first calculated point; a start
                    // at or before the previous end station means there is no gap and no filler
                    // faces.
                    if (!(linkInfo.CalculatedPoints[0].StationOffsetElevationToSubassembly[0] > previousEndStation))
                        continue;

                    // Both strips are indexed directly, so each must hold at least one station at
                    // this point.
                    ExportCorridorStation xsection = thisStrip.Stations[0];
                    ExportCorridorStation xsectionP = previousStrip.Stations[previousStrip.Stations.Count - 1];
                    
                    // Only links with NoFace false are counted, the same links the passes below
                    // try to pair.
                    int faceLinkCount = 0;
                    
                    for (int j = 0; j < xsection.Sections.Count; j++)
                    {
                        for (int k = 0; k < xsection.Sections[j].CalculatedLinks.Count; k++)
                        {
                            if (!xsection.Sections[j].CalculatedLinks[k].NoFace)
                                faceLinkCount++;
                        }
                    }

                    int faceLinkCountP = 0;

                    for (int j = 0; j < xsectionP.Sections.Count; j++)
                    {
                        for (int k = 0; k < xsectionP.Sections[j].CalculatedLinks.Count; k++)
                        {
                            if (!xsectionP.Sections[j].CalculatedLinks[k].NoFace)
                                faceLinkCountP++;
                        }
                    }
                    
                    // We have to connect these two cross sections over all the links
                    // using code, class and/or subgrade name

                    int maxLinks = faceLinkCount;
                    bool reverseOrder = false;

                    // The side with fewer face links drives the search, so each of its links looks
                    // for a partner on the other side; 8 links here against 6 in the previous
                    // section swaps the roles, maxLinks becomes 6 and reverseOrder is set.
                    if (faceLinkCount > faceLinkCountP)
                    {
                        xsection = previousStrip.Stations[previousStrip.Stations.Count - 1];
                        xsectionP = thisStrip.Stations[0];
                        maxLinks = faceLinkCountP;
                        reverseOrder = true;
                    }

                    int addedLinks = 0;

                    // First try with code set + linestyle name + class name + subgrade name

                    int countAdded = 0;

                    for (int j = 0; j < xsection.Sections.Count; j++)
                    {
                        ExportAppliedSubAssembly section = xsection.Sections[j];

                        for (int k = 0; k < section.CalculatedLinks.Count; k++)
                        {
                            ExportCalculatedLink link = section.CalculatedLinks[k];
                            if (link.NoFace)
                                continue;

                            ExportCalculatedLink pLink;

                            // In reverse order the driving link comes from the previous strip, so
                            // its partner is sought among this strip's links with no previous
                            // connection; otherwise it is sought among the previous strip's links
                            // with no next connection.
                            if (reverseOrder)
                                pLink = xsectionP.FindNoPreviousMatchingRegionLink(section, link);
                            else
                                pLink = xsectionP.FindNoNextMatchingRegionLink(section, link);
                                
                            if (pLink != null)
                            {
                                // The arguments are swapped so the previous strip's link is always
                                // passed first, and the filler face is always added to thisStrip.
                                if (reverseOrder)
                                    thisStrip.CreateFillerFaceLinkToLink(link, pLink, true);
                                else
                                    thisStrip.CreateFillerFaceLinkToLink(pLink, link, true);
                                
                                countAdded++;
                            }
                        }
                    }

                    // addedLinks accumulates over the passes; each later pass runs only while it
                    // differs from maxLinks and walks every face link of the driving section
                    // again.
                    addedLinks += countAdded;

                    // Try again with class and dataset name + subgrade

                    if (maxLinks != addedLinks)
                    {
                        countAdded = 0;

                        for (int j = 0; j < xsection.Sections.Count; j++)
                        {
                            ExportAppliedSubAssembly section = xsection.Sections[j];

                            for (int k = 0; k < section.CalculatedLinks.Count; k++)
                            {
                                ExportCalculatedLink link = section.CalculatedLinks[k];
                                if (link.NoFace)
                                    continue;

                                ExportCalculatedLink pLink;

                                if (reverseOrder)
                                    pLink = xsectionP.FindNoPreviousMatchingRegionLinkByBareClass(section, link);
                                else
                                    pLink = xsectionP.FindNoNextMatchingRegionLinkByBareClass(section, link);
                                    
                                if (pLink != null)
                                {
                                    if (reverseOrder)
                                        thisStrip.CreateFillerFaceLinkToLink(link, pLink, true);
                                    else
                                        thisStrip.CreateFillerFaceLinkToLink(pLink, link, true);
                                    
                                    countAdded++;
                                }
                            }
                        }

                        addedLinks += countAdded;
                    }

                    // Try again with codes only

                    if (maxLinks != addedLinks)
                    {
                        countAdded = 0;

                        for (int j = 0; j < xsection.Sections.Count; j++)
                        {
                            ExportAppliedSubAssembly section = xsection.Sections[j];

                            for (int k = 0; k < section.CalculatedLinks.Count; k++)
                            {
                                ExportCalculatedLink link = section.CalculatedLinks[k];
                                if (link.NoFace)
                                    continue;

                                ExportCalculatedLink pLink;

                                if (reverseOrder)
                                    pLink = xsectionP.FindNoPreviousMatchingRegionLinkByCodes(section, link);
                                else
                                    pLink = xsectionP.FindNoNextMatchingRegionLinkByCodes(section, link);
                                    
                                if (pLink != null)
                                {
                                    if (reverseOrder)
                                        thisStrip.CreateFillerFaceLinkToLink(link, pLink, true);
                                    else
                                        thisStrip.CreateFillerFaceLinkToLink(pLink, link, true);
                                    
                                    countAdded++;
                                }
                            }
                        }

                        addedLinks += countAdded;
                    }

                    // Try with class and subgrade only

                    if (maxLinks != addedLinks)
                    {
                        countAdded = 0;

                        for (int j = 0; j < xsection.Sections.Count; j++)
                        {
                            ExportAppliedSubAssembly section = xsection.Sections[j];

                            for (int k = 0; k < section.CalculatedLinks.Count; k++)
                            {
                                ExportCalculatedLink link = section.CalculatedLinks[k];
                                if (link.NoFace)
                                    continue;

                                ExportCalculatedLink pLink;

                                if (reverseOrder)
                                    pLink = xsectionP.FindNoPreviousMatchingRegionLinkByBareClassNoCodes(section, link);
                                else
                                    pLink = xsectionP.FindNoNextMatchingRegionLinkByBareClassNoCodes(section, link);
                                    
                                if (pLink != null)
                                {
                                    if (reverseOrder)
                                        thisStrip.CreateFillerFaceLinkToLink(link, pLink, true);
                                    else
                                        thisStrip.CreateFillerFaceLinkToLink(pLink, link, true);
                                    
                                    countAdded++;
                                }
                            }
                        }

                        addedLinks += countAdded;
                    }

                    // Finally try subgrade only

                    if (maxLinks != addedLinks)
                    {
                        countAdded = 0;

                        for (int j = 0; j < xsection.Sections.Count; j++)
                        {
                            ExportAppliedSubAssembly section = xsection.Sections[j];

                            for (int k = 0; k < section.CalculatedLinks.Count; k++)
                            {
                                ExportCalculatedLink link = section.CalculatedLinks[k];
                                if (link.NoFace)
                                    continue;

                                ExportCalculatedLink pLink;

                                if (reverseOrder)
                                    pLink = xsectionP.FindNoPreviousMatchingRegionLinkNoClassNoCodes(section, link);
                                else
                                    pLink = xsectionP.FindNoNextMatchingRegionLinkNoClassNoCodes(section, link);
                                    
                                if (pLink != null)
                                {
                                    if (reverseOrder)
                                        thisStrip.CreateFillerFaceLinkToLink(link, pLink, true);
                                    else
                                        thisStrip.CreateFillerFaceLinkToLink(pLink, link, true);
                                    
                                    countAdded++;
                                }
                            }
                        }

                        addedLinks += countAdded;
                    }
                }
            }
        }

        /// <summary>
        /// Assigns materials to every applied subassembly in every strip and station, and to their
        /// face links. A class-name match sets the subassembly's material and tries to build its
        /// link sequence; when there is no class match or the sequence fails, face links get
        /// materials either from their own codes or from the subassembly.
        /// </summary>
        private void GenerateLinkSequences(string corridorCode, SurfaceMaterialMatcher materialMatcher)
        {
            // Per obtained sequence add the unpaved/paved masks

            Hashtable classesHash = new Hashtable();
            // Both caches also keep null results, since Contains tests only the key, so each class
            // name or code reaches the matcher at most once per call.
            Hashtable codesHash = new Hashtable();

            for (int i = 0; i < strips.Count; i++)
            {
                for (int j = 0; j < strips[i].Stations.Count; j++)
                {
                    for (int k = 0; k < strips[i].Stations[j].Sections.Count; k++)
                    {
                        ExportAppliedSubAssembly appliedSubAssembly = strips[i].Stations[j].Sections[k];

                        // Runs for every section before the material lookup, including sections
                        // that end up with no match.
                        appliedSubAssembly.PrepareForLinkMeshing(corridorCode);

                        MaterialMatchData mData;

                        string className = appliedSubAssembly.SubAssemblyDbEntity.EitherClassOrMacroName;

                        if (classesHash.Contains(className))
                            mData = classesHash[className] as MaterialMatchData;
                        else
                        {
                            mData = materialMatcher.MatchClass(className);
                            classesHash.Add(className, mData);
                        }


                        // Once we have created features per Applied Subassembly, pair the Left and Right features
                        // to form TraverseSegments...

                        bool generatedSequence = false;

                        if (mData != null)
                        {
                            appliedSubAssembly.UTile = mData.URepeat;
                            appliedSubAssembly.VTile = mData.VRepeat;
                            appliedSubAssembly.MaterialId = mData.MaterialId;
                            appliedSubAssembly.HasMappingMatch = true;

                            generatedSequence = appliedSubAssembly.GenerateLinkSequence();
                            // Only a failure after a class match is recorded; subassemblies
                            // without a class match never enter the list.
                            if (!generatedSequence)
                            {
                                brokenSequenceSubAssemblyNames.Add(appliedSubAssembly.SubAssemblyDbEntity.Name);
                            }
                        }

                        if (!generatedSequence)
                        {

                            // No class match: each face link is matched by its corridor codes
                            // other than corridorCode, falling back to corridorCode itself when
                            // the link has none.
                            if (mData == null)
                            {
                                for (int l = 0; l < appliedSubAssembly.CalculatedLinks.Count; l++)
                                {
                                    ExportCalculatedLink link = appliedSubAssembly.CalculatedLinks[l];
                                    if (link.NoFace)
                                        continue;

                                    IList<string> codeNames = link.GetCorridorCodesExcluding(corridorCode);

                                    if (codeNames.Count == 0)
                                    {
                                        // try corridor code
                                        if (codesHash.Contains(corridorCode))
                                            mData = codesHash[corridorCode] as MaterialMatchData;
                                        else
                                        {
                                            mData = materialMatcher.MatchLink(corridorCode);
                                            codesHash.Add(corridorCode, mData);
                                        }

                                        if (mData != null)
                                        {
                                            link.UTile = mData.URepeat;
                                            link.VTile = mData.VRepeat;
                                            link.MaterialId = mData.MaterialId;
                                            link.HasMappingMatch = true;
                                        }
                                    }
                                    else
                                    {
                                        // Every code is tried without stopping, so the last
                                        // matching code wins: if codes A then B both match, B's
                                        // material remains, while an unmatched later code leaves
                                        // the earlier assignment in place.
                                        for (int m = 0; m < codeNames.Count; m++)
                                        {
                                            if (codesHash.Contains(codeNames[m]))
                                                mData = codesHash[codeNames[m]] as MaterialMatchData;
                                            else
                                            {
                                                mData = materialMatcher.MatchLink(codeNames[m]);
                                                codesHash.Add(codeNames[m], mData);
                                            }

                                            if (mData != null)
                                            {
                                                link.UTile = mData.URepeat;
                                                link.VTile = mData.VRepeat;
                                                link.MaterialId = mData.MaterialId;
                                                link.HasMappingMatch = true;
                                            }
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Class matched but the sequence failed: every face link takes the
                                // subassembly's tiling and material and is marked as inherited.
                                for (int l = 0; l < appliedSubAssembly.CalculatedLinks.Count; l++)
                                {
                                    ExportCalculatedLink link = appliedSubAssembly.CalculatedLinks[l];
                                    if (link.NoFace)
                                        continue;

                                    link.UTile = appliedSubAssembly.UTile;
                                    link.VTile = appliedSubAssembly.VTile;
                                    link.MaterialId = appliedSubAssembly.MaterialId;
                                    link.HasMappingMatch = true;
                                    link.HasInheritedMappingMatch = true;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Called on every strip, empty ones included.
        /// </summary>
        private void GenerateLinkStrips()
        {
            for (int i = 0; i < strips.Count; i++)
                strips[i].GenerateLinkStrips();
        }
        
        #endregion

        #region Overridden Methods

        /// <summary>
        /// Field order here must match Read; strips and broken sequence names are not written and
        /// come back only through GenerateStrips.
        /// </summary>
        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());

            WriteElementData(bw);

            WriteBinString(bw, CodeSetStyleName);
            bw.Write(MaxTriangleSideLength);

            // Write FeatureLine Code Set Style Info

            bw.Write(codeInfos.Count);
            for (int i = 0; i < codeInfos.Count; i++)
                codeInfos[i].Write(bw);

            // Write FeatureLines at Baseline and Offset Baselines

            bw.Write(baseLines.Count);
            for (int i = 0; i < baseLines.Count; i++)
                baseLines[i].Write(bw);
        }

        /// <summary>
        /// Starts at the element data, unlike Write, which emits the type string first, so the
        /// stream must already be past that string. The lists are appended to without clearing.
        /// </summary>
        public override void Read(BinaryReader br)
        {
            ReadElementData(br);

            CodeSetStyleName = ReadBinString(br);
            MaxTriangleSideLength = br.ReadDouble();

            // Read FeatureLine Code Info
            int codeInfoCount = br.ReadInt32();
            for (int i = 0; i < codeInfoCount; i++)
            {
                ExportFeatureLineCodeInfo codeInfo = new ExportFeatureLineCodeInfo();
                codeInfo.Read(br);
                codeInfos.Add(codeInfo);
            }

            // Read FeatureLines at Baseline and Offset Baselines
            int baselinesCount = br.ReadInt32();
            for (int i = 0; i < baselinesCount; i++)
            {
                ExportBaseLine baseline = new ExportBaseLine();
                baseline.Read(br);
                baseLines.Add(baseline);
            }
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append(base.AsString());

            sb.AppendFormat("CodeSet Style Name       : {0}\n", CodeSetStyleName);
            sb.AppendFormat("Max Triangle Side Length : {0}\n", MaxTriangleSideLength);
            sb.AppendFormat("BaseLines Count          : {0}\n", baseLines.Count);
            sb.AppendFormat("CodeInfo Count           : {0}\n\n", codeInfos.Count);

            sb.Append("--- Code Info (index, name, connected, drawn) ---\n");
            for (int i = 0; i < codeInfos.Count; i++)
            {
                sb.AppendFormat("[{0}] : {1}, {2}, {3}\n", i, codeInfos[i].CodeName, codeInfos[i].IsConnect, codeInfos[i].IsDraw);
            }

            return sb.ToString();
        }

        
        #endregion

    }
}
