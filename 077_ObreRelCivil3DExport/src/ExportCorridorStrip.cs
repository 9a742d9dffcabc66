/*
 * Builds the mesh and feature-line data for one stretch of a corridor, meaning one baseline within
 * one region. The constructor collects that baseline's stations. It then attaches each applied
 * subassembly to the station whose value it matches exactly, and links every calculated link back
 * to its subassembly. Callers then run GenerateFeaturelineData, GenerateFeatureLineGroups and
 * GenerateLinkStrips: the first two chain coded points across stations into deduplicated,
 * left-to-right ordered feature lines, and the last joins matching links between neighbouring
 * stations into quad strips plus triangle or quad filler faces. All faces index into shared,
 * deduplicated vertex and texture-coordinate lists, and each new vertex also feeds the two Vesper
 * tags.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Windows.Forms;

// AUTOCAD
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.AutoCAD.DatabaseServices;

using ObreRel.Core.Geo;
using ObreRel.Data.Vesper;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// The public list properties return the live internal lists rather than copies, so a caller
    /// that edits them changes this strip's state.
    /// </summary>
    public class ExportCorridorStrip : ExportElement
    {
	    //
	    // Caching
	    //

	    private readonly Hashtable meshPointsCache = new Hashtable();
	    /// <summary>
	    /// Same scheme for texture coordinates: an "x,y" key to an index in mapPoints.
	    /// </summary>
	    private readonly Hashtable mapPointsCache = new Hashtable();

	    //
	    // Stations
	    //

	    private readonly List<ExportCorridorStation> stations = new List<ExportCorridorStation>();

	    //
	    // Feature Lines
	    //
	
	    private readonly List<RawFeatureLine> rawFeatureLines = new List<RawFeatureLine>();
	    /// <summary>
	    /// Built by GenerateFeatureLineGroups from non-duplicate lines only, one group per point
	    /// code, in the lateral order of each group's leftmost line.
	    /// </summary>
	    private readonly List<RawFeatureLineGroup> rawFeatureLineGroups = new List<RawFeatureLineGroup>();

	    //
	    // Siamese
	    //

	    public bool HadSiameseRawFeatureLinePoints { get; private set; }

	    /// <summary>
	    /// Gains one subassembly name for every point dropped because it shared a station with a
	    /// line's last point at a different offset, so a name can appear many times; like
	    /// HadSiameseRawFeatureLinePoints, it is only ever added to in this class.
	    /// </summary>
	    private readonly List<string> siameseSubAssemblyNames = new List<string>();

	    //
	    // Links
	    //

	    private readonly List<RawLinkStripGroup> linkGroups = new List<RawLinkStripGroup>();
	
	    //
	    // Point & Mapping Coordinates
	    //

	    private readonly List<ExportCalculatedPoint> meshPoints = new List<ExportCalculatedPoint>();
	    /// <summary>
	    /// Texture coordinates referenced by the faces' MapIndex fields; meshPoints above is kept
	    /// entry for entry in step with the SOE and point-code tags.
	    /// </summary>
	    private readonly List<GeoVector2D> mapPoints = new List<GeoVector2D>();

	    //
	    // Fill Faces
	    //

	    private readonly List<RawLinkFace> fillerFaces = new List<RawLinkFace>();

	    //
	    // Linking
	    //

	    public ExportCorridorStrip NextStrip { get; set; }
	    /// <summary>
	    /// Neighbouring strips are assigned from outside; this class only reads them, in AsString.
	    /// </summary>
	    public ExportCorridorStrip PreviousStrip { get; set; }

	    //
	    // Info by Index
	    //

	    public int BaseLineIndex { get; set; }
	    /// <summary>
	    /// These indices are printed by AsString, which also prints them for the neighbouring
	    /// strips.
	    /// </summary>
	    public int OffsetBaseLineIndex { get; set; }
	    public int RegionIndex { get; set; }

	    //
	    // Constructor
	    //

	    public ExportCorridorStrip(
		    ExportBaseBaseLine baseLine,
		    ExportBaseLineRegion region,
		    int baseLineIndex, int regionIndex, int offsetBaseLineIndex, ExportCorridor parentCorridor)
	    {
		    // BaseLine and Region must be set before the generators run, because both generators
		    // read them; feature lines and link strips are not built here and need the public
		    // Generate calls.
		    this.BaseLine = baseLine;
		    this.Region = region;

		    this.BaseLineIndex = baseLineIndex;
		    this.OffsetBaseLineIndex = offsetBaseLineIndex;
		    this.RegionIndex = regionIndex;

		    this.ParentCorridor = parentCorridor;

		    // Stations must exist before GenerateStationData, which attaches subassemblies to
		    // them.
		    this.GenerateStations();
		    this.GenerateStationData();
	    }

	    //
	    // Generators
	    //

	    private void GenerateStations()
	    {
		    this.stations.Clear();

		    // Only the three baseline kinds are handled; any other ElementType leaves the strip
		    // with no stations, so IsEmpty reports true.
		    switch (this.BaseLine.ElementType)
		    {
			    case ExportElementType.C3DBaseLine:
				    // A plain baseline takes its stations from the region, while offset baselines
				    // carry their own sorted stations; a null array yields no stations.
				    if (this.Region.SortedStations != null)
				    {
					    for (int i = 0; i < this.Region.SortedStations.Length; i++)
					    {
						    stations.Add(new ExportCorridorStation(this.Region.SortedStations[i]));
					    }
				    }
				    break;
			    case ExportElementType.C3DOffsetBaseLine:
				    ExportOffsetBaseLine obl = this.BaseLine as ExportOffsetBaseLine;

				    if (obl.SortedStations != null)
				    {
					    for (int i = 0; i < obl.SortedStations.Length; i++)
					    {
						    stations.Add(new ExportCorridorStation(obl.SortedStations[i]));
					    }
				    }
				    break;
			    case ExportElementType.C3DHardcodedOffsetBaseLine:
                    ExportHardcodedOffsetBaseLine obl2 = this.BaseLine as ExportHardcodedOffsetBaseLine;

				    if (obl2.SortedStations != null)
				    {
					    for (int i = 0; i < obl2.SortedStations.Length; i++)
					    {
						    stations.Add(new ExportCorridorStation(obl2.SortedStations[i]));
					    }
				    }
				    break;
		    }
	    }

        private void GenerateStationData()
        {
            // Subassemblies are requested by this baseline's UniqueId, so only those applied to it
            // are considered.
            int blUniqueId = this.BaseLine.UniqueId;
            IList<ExportAppliedSubAssembly> appliedSubAssemblies = this.Region.GetAppliedSubAssemblies(blUniqueId);

            for (int i = 0; i < stations.Count; i++)
            {
                for (int j = 0; j < appliedSubAssemblies.Count; j++)
                {
                    // A subassembly is attached only when its origin station equals the station
                    // exactly as a double; one that matches no station is left out of every later
                    // step. Sections keep the order of appliedSubAssemblies, and that position is
                    // the section index used in feature-line keys.
                    if (appliedSubAssemblies[j].OriginStationOffsetElevationToBaseline[0] == stations[i].Station)
                    {
                        stations[i].Sections.Add(appliedSubAssemblies[j]);

                        for (int k = 0; k < appliedSubAssemblies[j].CalculatedLinks.Count; k++)
                        {
                            // Face creation, span mapping and the siamese bookkeeping all read
                            // SubAssemblyBelongedTo, so this back reference must be set before
                            // they run.
                            appliedSubAssemblies[j].CalculatedLinks[k].SubAssemblyBelongedTo = appliedSubAssemblies[j];
                        }
                    }
                }
            }
        }

        public void GenerateFeaturelineData(string corridorCode)
        {
	        // Rebuilding starts from scratch: each old line has its points cleared and is also
	        // dropped from the list.
	        if (this.rawFeatureLines.Count != 0)
	        {
		        for (int i = 0; i < this.rawFeatureLines.Count; i++)
		        {
			        this.rawFeatureLines[i].Points.Clear();
		        }
		        this.rawFeatureLines.Clear();
	        }

	        // The key "code,section index,point index" makes the same slot in the same section
	        // grow one line across stations. For example, code A on point 1 of section 0 gives the
	        // key "A,0,1" at every station, so those points chain together.
	        Hashtable lineLookup = new Hashtable();
	        for (int s = 0; s < this.stations.Count; s++)
	        {
		        ExportCorridorStation station = this.stations[s];

		        for (int ss = 0; ss < station.Sections.Count; ss++)
		        {
			        ExportAppliedSubAssembly section = station.Sections[ss];

			        string bareClassName = section.SubAssemblyDbEntity.EitherBareClassOrMacroName;

			        for (int l = 0; l < section.CalculatedLinks.Count; l++)
			        {
				        ExportCalculatedLink link = section.CalculatedLinks[l];

				        // Only links carrying the corridor code contribute, but every code on each
				        // of their points does, so a point with two codes feeds two lines.
				        if (link.HasCorridorCode(corridorCode))
				        {
					        for (int p = 0; p < link.CalculatedPoints.Count; p++)
					        {
						        ExportCalculatedPoint point = link.CalculatedPoints[p];

						        for (int c = 0; c < point.CorridorCodes.Count; c++)
						        {
							        string pointCode = point.CorridorCodes[c];

							        string featureLineIdKey = string.Format("{0},{1},{2}",
								        pointCode,
								        ss, // section index
								        p); // point index

							        RawFeatureLine line = null;

							        if (lineLookup.ContainsKey(featureLineIdKey))
							        {
								        line = (lineLookup[featureLineIdKey] as RawFeatureLine);
							        }
							        else
							        {
								        bool isLeft = false;

								        // The side is fixed by the first point seen for the key: a
								        // negative offset means left, and zero or positive means
								        // right.
								        if (point.StationOffsetElevationToBaseline[1] < 0.0)
								        {
									        isLeft = true;
								        }

								        line = new RawFeatureLine(
									        pointCode, featureLineIdKey,
									        ss, // section index
									        p,  // point index
									        isLeft,
									        bareClassName,
									        link); // link point received from

								        this.rawFeatureLines.Add(line);

								        lineLookup.Add(featureLineIdKey, line);
							        }

							        // The station index s lets AddRawFeaturelinePoint detect
							        // skipped stations and repeats at the same station.
							        this.AddRawFeaturelinePoint(line, s, l, p, point);
						        }
					        }
				        }
			        }
		        }
	        }

	        // Order matters here: the first pass marks whole-line copies, and the second pass only
	        // compares lines the first pass left unmarked.
	        this.FlagDuplicateRawFeatureLines();
	        this.AbsorbDuplicateRawFeatureLines();
        }

        /// <summary>
        /// Appends a point unless the line's last real point comes from the same station; a jump of
        /// more than one station first inserts a gap marker. For example, if the last point is at
        /// station 3, a new point at station 5 gives [.., 3, gap, 5], while a new point at station
        /// 4 is appended directly.
        /// </summary>
        private void AddRawFeaturelinePoint(
	        RawFeatureLine line,
	        int stationIndex, int linkIndex, int pointIndex,
	        ExportCalculatedPoint point)
        {
	        bool addPoint = true;

	        if (line.Points.Count != 0)
	        {
		        int lastPointIndex = line.Points.Count - 1;

		        // When the last entry is a gap marker no check is made, so the point is always
		        // appended.
		        if (!line.Points[lastPointIndex].IsGap)
		        {
			        if (line.Points[lastPointIndex].StationIndex == stationIndex)
			        {
				        if (line.Points[lastPointIndex].Point.StationOffsetElevationToBaseline[1] == point.StationOffsetElevationToBaseline[1])
				        {
					        // NOTE: some solution happen later down the chain passed this filter
					        addPoint = false;
				        }
				        else
				        {
					        // A second point at the same station but a different offset is also
					        // dropped, and recorded as siamese under the name of the subassembly
					        // whose link created the line.
					        addPoint = false;
					        this.HadSiameseRawFeatureLinePoints = true;

					        this.siameseSubAssemblyNames.Add(line.CalculatedLinkBelongedTo.SubAssemblyBelongedTo.SubAssemblyDbEntity.Name);
				        }
			        }
			        else if (line.Points[lastPointIndex].StationIndex + 1 != stationIndex)
			        {
				        // NOTE: gap because of filtered points
				        line.Points.Add(new RawFeatureLinePoint(true));
			        }
		        }
	        }

	        if (addPoint)
	        {
		        line.Points.Add(new RawFeatureLinePoint(stationIndex, linkIndex, pointIndex, point));
	        }
        }

        /// <summary>
        /// Marks line b as a copy of line a when both share the point code ignoring case, the side,
        /// the point count including gaps, and the exact offset of the first point. Points[0] is
        /// always a real point, since a gap is only inserted after an existing one. A line already
        /// marked is neither used as a reference nor marked again, so in a run of equal lines the
        /// earliest in the list becomes the reference for all the others.
        /// </summary>
        private void FlagDuplicateRawFeatureLines()
        {
	        for (int a = 0; a < this.rawFeatureLines.Count; a++)
	        {
		        if (this.rawFeatureLines[a].DuplicateReference == null)
		        {
			        for (int b = 0; b < this.rawFeatureLines.Count; b++)
			        {
				        if (a != b && this.rawFeatureLines[b].DuplicateReference == null)
				        {
					        if (string.Compare(this.rawFeatureLines[a].PointCode, this.rawFeatureLines[b].PointCode, true, System.Globalization.CultureInfo.InvariantCulture) == 0 &&
						        this.rawFeatureLines[a].IsLeft == this.rawFeatureLines[b].IsLeft &&
						        this.rawFeatureLines[a].Points.Count == this.rawFeatureLines[b].Points.Count &&
						        this.rawFeatureLines[a].Points[0].Point.StationOffsetElevationToBaseline[1] == this.rawFeatureLines[b].Points[0].Point.StationOffsetElevationToBaseline[1])
					        {
						        this.rawFeatureLines[b].DuplicateReference = this.rawFeatureLines[a];
					        }
				        }
			        }
		        }
	        }
        }

        /// <summary>
        /// Merges lines that share code (ignoring case), side and section index among those the
        /// first pass left, keeping the one with more real points. For example, a with 10 entries
        /// including 1 gap counts 9, and b with 8 counts 8, so b points at a. On a tie, b, the
        /// inner-loop line, is absorbed. IsDuplicateBecauseOfMerge tells these lines apart from
        /// exact copies.
        /// </summary>
        private void AbsorbDuplicateRawFeatureLines()
        {
	        for (int a = 0; a < this.rawFeatureLines.Count; a++)
	        {
		        if (this.rawFeatureLines[a].DuplicateReference == null)
		        {
			        for (int b = 0; b < this.rawFeatureLines.Count; b++)
			        {
                        if (a != b && this.rawFeatureLines[b].DuplicateReference == null)
				        {
					        if (this.rawFeatureLines[a].SectionIndex == this.rawFeatureLines[b].SectionIndex &&
						        this.rawFeatureLines[a].IsLeft == this.rawFeatureLines[b].IsLeft &&
						        string.Compare(this.rawFeatureLines[a].PointCode, this.rawFeatureLines[b].PointCode, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
					        {
						        int aListCountWithoutGaps = this.rawFeatureLines[a].Points.Count - this.rawFeatureLines[a].TotalGaps;
						        int bListCountWithoutGaps = this.rawFeatureLines[b].Points.Count - this.rawFeatureLines[b].TotalGaps;

						        // NOTE: the longest guy gets the trophy
						        if (aListCountWithoutGaps > bListCountWithoutGaps)
						        {
							        this.rawFeatureLines[b].DuplicateReference = this.rawFeatureLines[a];
							        this.rawFeatureLines[b].IsDuplicateBecauseOfMerge = true;
						        }
                                else if (aListCountWithoutGaps < bListCountWithoutGaps)
						        {
							        this.rawFeatureLines[a].DuplicateReference = this.rawFeatureLines[b];
							        this.rawFeatureLines[a].IsDuplicateBecauseOfMerge = true;
						        }
						        else
						        {
							        this.rawFeatureLines[b].DuplicateReference = this.rawFeatureLines[a];
							        this.rawFeatureLines[b].IsDuplicateBecauseOfMerge = true;
						        }
					        }
				        }
			        }
		        }
	        }
        }

        /// <summary>
        /// Gives each non-duplicate line a LateralIndex counting up from 0 in ascending order of
        /// its first point's offset, so left lines come before right ones. Equal offsets are
        /// handled by taking only lines whose LateralIndex is still -1: offsets -3, 2, 2 give
        /// indexes 0, 1, 2, with the two 2.0 lines taken in list order.
        /// </summary>
        private void PerformLateralOrderingOfFeatureLines()
        {
	        // NOTE: only look at non dupe lines
	        int countNonDupLines = 0;
	        for (int f = 0; f < this.rawFeatureLines.Count; f++)
	        {
		        if (this.rawFeatureLines[f].DuplicateReference == null)
		        {
			        countNonDupLines++;
		        }
	        }

	        double[] offsets = new double[countNonDupLines];
	        int nonDupLineCount = 0;
	        for (int f = 0; f < this.rawFeatureLines.Count; f++)
	        {
		        if (this.rawFeatureLines[f].DuplicateReference == null)
		        {
			        offsets[nonDupLineCount] = this.rawFeatureLines[f].Points[0].Point.StationOffsetElevationToBaseline[1];
			        nonDupLineCount++;
		        }
	        }
	        Array.Sort(offsets);

	        for (int o = 0; o < countNonDupLines; o++)
	        {
		        for (int l = 0; l < this.rawFeatureLines.Count; l++)
		        {
			        if (this.rawFeatureLines[l].DuplicateReference == null &&
				        this.rawFeatureLines[l].LateralIndex == -1 &&
				        this.rawFeatureLines[l].Points[0].Point.StationOffsetElevationToBaseline[1] == offsets[o])
			        {
				        this.rawFeatureLines[l].LateralIndex = o;
				        break;
			        }
		        }
	        }
        }

        public void GenerateFeatureLineGroups()
        {
	        // Old groups are emptied and dropped before rebuilding.
	        if (this.rawFeatureLineGroups.Count != 0)
	        {
		        for (int i = 0; i < this.rawFeatureLineGroups.Count; i++)
		        {
			        this.rawFeatureLineGroups[i].RawFeatureLines.Clear();
		        }
		        this.rawFeatureLineGroups.Clear();
	        }

	        // Lateral indexes must be set first, because lines are fetched below by index 0, 1, 2
	        // and so on, in that order.
	        this.PerformLateralOrderingOfFeatureLines();

	        int nonDupLines = 0;
	        for (int f = 0; f < this.rawFeatureLines.Count; f++)
	        {
		        if (this.rawFeatureLines[f].DuplicateReference == null)
		        {
			        nonDupLines++;
		        }
	        }

	        // Groups are keyed by exact point code, and both groups and their lines come out in
	        // lateral order. For example, offsets -5 with code A, -3 with B, 3 with B and 5 with A
	        // give group A [-5, 5] followed by group B [-3, 3].
	        Hashtable groupLookup = new Hashtable();
	        for (int f = 0; f < nonDupLines; f++)
	        {
		        RawFeatureLine line = this.FindNonDuplicateByLateralIndex(f);
		        RawFeatureLineGroup group = null;

		        if (!groupLookup.Contains(line.PointCode))
		        {
			        group = new RawFeatureLineGroup(line.PointCode);
			        groupLookup.Add(line.PointCode, group);
										
			        this.rawFeatureLineGroups.Add(group);
		        }
		        else
		        {
			        group = (groupLookup[line.PointCode] as RawFeatureLineGroup);
		        }

                group.RawFeatureLines.Add(line);
	        }
        }

        /// <summary>
        /// Returns the index of a vertex with the same BaselineXYZ, adding it if new. The "R"
        /// format round-trips each double, so only bit-identical coordinates are merged. A new
        /// point appends its station, offset and elevation to soeTag and its codes to
        /// pointCodesTag, which keeps both tags aligned with meshPoints by index; two faces sharing
        /// a link corner therefore get the same index for it.
        /// </summary>
        public int AddMeshPoint(ExportCalculatedPoint point)
        {
	        string pointId = string.Format("{0:R},{1:R},{2:R}",
		        point.BaselineXYZ[0], point.BaselineXYZ[1], point.BaselineXYZ[2]);

	        if (!this.meshPointsCache.Contains(pointId))
	        {
		        this.meshPoints.Add(point);

		        this.soeTag.SOE.Add(
			        new GeoVector3D(
			            point.StationOffsetElevationToBaseline[0],
			            point.StationOffsetElevationToBaseline[1],
			            point.StationOffsetElevationToBaseline[2]));

		        this.pointCodesTag.Codes.Add(point.GetCodesAsDelimitedString());

		        int index = this.meshPoints.Count - 1;
		        this.meshPointsCache.Add(pointId, index);

		        return index;
	        }

	        return (int)this.meshPointsCache[pointId];
        }

        /// <summary>
        /// Same deduplication for texture coordinates, without any tag; two faces that both use
        /// (0.4, 2.0) share one map index.
        /// </summary>
        public int AddMapPoint(GeoVector2D point)
        {
	        string pointId = string.Format("{0:R},{1:R}", point.X, point.Y);

	        if (!this.mapPointsCache.Contains(pointId))
	        {
		        this.mapPoints.Add(point);

		        int index = this.mapPoints.Count - 1;
		        this.mapPointsCache.Add(pointId, index);

		        return index;
	        }

	        return (int)this.mapPointsCache[pointId];
        }

        /// <summary>
        /// Joins each face-bearing link at one station to its match at the next station through
        /// NextLinkInStrip and PreviousLinkInStrip, then builds faces in a fixed order. The last
        /// station has no following station, which sets the loop bound; links marked NoFace are
        /// never joined.
        /// </summary>
        public void GenerateLinkStrips()
        {
            for (int s = 0; s < (this.stations.Count - 1); s++)
            {
                for (int sa = 0; sa < this.stations[s].Sections.Count; sa++)
                {
                    ExportAppliedSubAssembly section = this.stations[s].Sections[sa];

                    for (int l = 0; l < section.CalculatedLinks.Count; l++)
                    {
                        ExportCalculatedLink link = section.CalculatedLinks[l];

                        if (!link.NoFace)
                        {
                            ExportCalculatedLink matchLink = this.stations[s + 1].FindMatchingLink(section, link);

                            if (matchLink != null)
                            {
                                link.NextLinkInStrip = matchLink;
                                matchLink.PreviousLinkInStrip = link;
                            }
                        }
                    }
                }
            }

            // cache length after mapping
            this.corridorLength = this.BaseLine.GetAccurateLength();

            // NOTE: can only be called after the initial linking
            this.ApplyOvershadowFlags(true);
            // corridorLength, cached just above, must be set before any face is made, because
            // mapping coordinates divide by it; both sides are flagged before any strip is walked.
            this.ApplyOvershadowFlags(false);

            // NOTE: can only be called after the overshawdow flags have been set
            this.GenerateLinkStripGroupsLongitundinal();

            // Filler faces come after the strips, so they only bridge links the matching pass left
            // unjoined; each side is handled in its own pass.
            this.GenerateLinkFillerFaces(true);
            this.GenerateLinkFillerFaces(false);

            // Clearing here means AddMeshPoint and AddMapPoint no longer merge against points
            // added during this run.
            this.meshPointsCache.Clear();
            this.mapPointsCache.Clear();
        }

        /// <summary>
        /// Among one side's face-generating links at a station, finds sets whose first points have
        /// equal BaselineXYZ[0] and [2], flags them HasBranches, and marks all but the steepest
        /// IsOvershadowed. Stations with fewer than two such links are skipped.
        /// </summary>
        private void ApplyOvershadowFlags(bool isLeft)
        {
	        for (int s = 0; s < this.stations.Count; s++)
	        {
		        IList<ExportCalculatedLink> link = this.stations[s].GetFaceGeneratingLinksByDirection(isLeft);

		        if (link.Count >= 2)
		        {
			        for (int l = 0; l < link.Count; l++)
			        {
				        // Skip serves here as an "already collected" marker, so it is reset per
				        // station before grouping; it stays set on grouped links after the method
				        // returns.
				        link[l].Skip = false;
			        }

			        // NOTE: check on every iteration to avoid value outdating
			        for (int f = 0; f < link.Count; f++)
			        {
				        // Trace with links A, B and C sharing a start point: at f = A, l = B adds
				        // A and B, and l = C adds C, giving fellows A, B, C. At f = B and f = C
				        // every link is already Skip, so fellows stays empty and nothing changes.
				        List<ExportCalculatedLink> fellows = new List<ExportCalculatedLink>();

				        double offsetA = link[f].CalculatedPoints[0].BaselineXYZ[0];
				        double eleA = link[f].CalculatedPoints[0].BaselineXYZ[2];

				        for (int l = 0; l < link.Count; l++)
				        {
					        if (f != l)
					        {
						        double offsetB = link[l].CalculatedPoints[0].BaselineXYZ[0];
						        double eleB = link[l].CalculatedPoints[0].BaselineXYZ[2];

						        if (offsetA == offsetB &&
							        eleA == eleB)
						        {
							        if (!link[f].Skip)
							        {
								        link[f].Skip = true;
								        link[f].HasBranches = true;
								        fellows.Add(link[f]);
							        }

							        if (!link[l].Skip)
							        {
								        link[l].Skip = true;
								        link[l].HasBranches = true;
								        fellows.Add(link[l]);
							        }
						        }
					        }
				        }

				        // A single link is never overshadowed. With several, the highest Slope
				        // after CalculateSlope wins, and on equal slopes the earliest fellow keeps
				        // the win because the test is strictly greater.
				        if (fellows.Count > 1)
				        {
					        int slopeIndex = 0;
					        double slopeValue = double.MinValue;

					        for (int i = 0; i < fellows.Count; i++)
					        {
						        fellows[i].CalculateSlope();

						        if (fellows[i].Slope > slopeValue)
						        {
							        slopeValue = fellows[i].Slope;
							        slopeIndex = i;
						        }
					        }

					        for (int i = 0; i < fellows.Count; i++)
					        {
						        if (i != slopeIndex)
						        {
							        fellows[i].IsOvershadowed = true;
						        }
					        }
				        }
			        }
		        }
	        }
        }

        /// <summary>
        /// Builds one RawLinkStripGroup per subassembly name, then walks each face-bearing link's
        /// NextLinkInStrip chain into a strip of quads starting at station s. HasGeneratedFace
        /// marks each link that produced a face, so a link reached in the middle of an earlier
        /// chain never starts a second strip.
        /// </summary>
        private void GenerateLinkStripGroupsLongitundinal()
        {
            if (this.stations.Count == 0)
            {
	            return;
            }

	        Hashtable groupLookup = new Hashtable();

	        for (int s = 0; s < this.stations.Count; s++)
	        {	
		        for (int sa = 0; sa < this.stations[s].Sections.Count; sa++)
		        {
			        ExportAppliedSubAssembly section = this.stations[s].Sections[sa];

			        RawLinkStripGroup lGroup;
			        // Names are matched exactly; a group is created even if none of its links end
			        // up in a strip.
			        if (!groupLookup.Contains(section.SubAssemblyDbEntity.Name))
			        {
				        lGroup = new RawLinkStripGroup(this, section);

				        this.linkGroups.Add(lGroup);
				        groupLookup.Add(section.SubAssemblyDbEntity.Name, lGroup);
			        }
			        else
			        {
				        lGroup = (groupLookup[section.SubAssemblyDbEntity.Name] as RawLinkStripGroup);
			        }

                    for (int l = 0; l < section.CalculatedLinks.Count; l++)
                    {
				        ExportCalculatedLink link = section.CalculatedLinks[l];

				        if (!link.NoFace && !link.HasGeneratedFace)
				        {	
					        RawLinkStrip lStrip = new RawLinkStrip(lGroup, s);

					        ExportCalculatedLink currLink = link;

					        int totalLinks = 0;

					        // For example, a chain starting at station 2 and running through
					        // stations 3, 4 and 5 gives three faces and EndStation = StartStation
					        // + 3.
					        while (currLink.NextLinkInStrip != null)
					        {
                                lStrip.Faces.Add(this.CreateRawLinkFace(lStrip, currLink, currLink.NextLinkInStrip, false, false));

						        // NOTE: marking that this link has already gen'ed a face
						        currLink.HasGeneratedFace = true;

						        currLink = currLink.NextLinkInStrip;

						        totalLinks++;
					        }

					        // The final link of a chain has no next link and is not marked, so
					        // when it is visited it yields an empty strip, which is discarded
					        // here.
					        if (lStrip.Faces.Count != 0)
					        {
						        lStrip.EndStation = lStrip.StartStation + totalLinks;
						        lGroup.Strips.Add(lStrip);
					        }
				        }
			        }
		        }
	        }
        }

        /// <summary>
        /// For each pair of neighbouring stations, bridges the links on one side that have no next
        /// link to the links at the next station that have no previous link. One to one gives a
        /// quad; one to many or many to one gives a quad to the first link plus triangles to the
        /// rest; many to many adds nothing.
        /// </summary>
        private void GenerateLinkFillerFaces(bool isLeft)
        {
	        if (this.stations.Count == 0)
	        {
		        return;
	        }

	        for (int s = 0; s < this.stations.Count - 1; s++)
	        {
		        IList<ExportCalculatedLink> nonSnappedLinks = this.stations[s].GetLinksUnconnectNext(isLeft);

		        if (nonSnappedLinks.Count != 0)
		        {
			        IList<ExportCalculatedLink> nextLinks = this.stations[s + 1].GetLinksUnconnectPrevious(isLeft);

			        if (nextLinks.Count != 0)
			        {
				        // Faces made in this pass are never region fill faces;
				        // CreateFillerFaceLinkToLink is public, so other code can pass true.
				        if (nonSnappedLinks.Count == 1 && nextLinks.Count == 1)
				        {
					        this.CreateFillerFaceLinkToLink(nonSnappedLinks[0], nextLinks[0], false);
				        }
				        else if (nonSnappedLinks.Count == 1 && nextLinks.Count > 1)
				        {
					        this.CreateFillerFaceLinktoMany(nonSnappedLinks[0], nextLinks, false);
				        }
				        else if (nonSnappedLinks.Count > 1 && nextLinks.Count == 1)
				        {
					        this.CreateFillerFaceManyToLink(nonSnappedLinks, nextLinks[0], false);
				        }
			        }
		        }
	        }
        }

        /// <summary>
        /// Builds a quad with no owning strip and joins the two links in both directions, just as a
        /// strip match would.
        /// </summary>
        public void CreateFillerFaceLinkToLink(ExportCalculatedLink link1, ExportCalculatedLink link2, bool isRegionFillFace)
        {
	        RawLinkFace filler = this.CreateRawLinkFace(null, link1, link2, true, isRegionFillFace);

            // NOTE: handshake connection between the other neighbors
	        link1.NextLinkInStrip = link2;
	        link2.PreviousLinkInStrip = link1;

	        this.fillerFaces.Add(filler);
        }

        private void CreateFillerFaceLinktoMany(ExportCalculatedLink link, IList<ExportCalculatedLink> nextLinks, bool isRegionFillFace)
        {
	        // The first target gets a full quad and the two-way join; each further target only
	        // gets a triangle fanning out from link.
	        this.CreateFillerFaceLinkToLink(link, nextLinks[0], isRegionFillFace);

	        for (int i = 1; i < nextLinks.Count; i++)
	        {
		        this.CreateFaceFillerPointToLinks(link, nextLinks[i], isRegionFillFace);
	        }
        }

        private void CreateFillerFaceManyToLink(IList<ExportCalculatedLink> links, ExportCalculatedLink nextLink, bool isRegionFillFace)
        {
	        // The first source gets the quad and the join; each further source only gets a
	        // triangle converging on nextLink.
	        this.CreateFillerFaceLinkToLink(links[0], nextLink, isRegionFillFace);

	        for (int i = 1; i < links.Count; i++)
	        {
		        this.CreateFaceFillerLinksToPoint(links[i], nextLink, isRegionFillFace);	
	        }
        }

        /// <summary>
        /// Makes a quad between link1 and link2, taking material and subassembly data from link1
        /// only and the station from link1's first point. Vertex order sets the face normal: with a
        /// material id above zero, a left-going link gives l1[1], l1[0], l2[0], l2[1], while zero
        /// or below gives l1[1], l2[1], l2[0], l1[0], the reverse winding. Right-going links swap
        /// [0] and [1] in both cases. Map indices follow the same corners, so each texture
        /// coordinate lands on its vertex.
        /// </summary>
        private RawLinkFace CreateRawLinkFace(RawLinkStrip strip,
	        ExportCalculatedLink link1, ExportCalculatedLink link2,
	        bool isFillFace, bool isRegionFillFace)
        {
	        RawLinkFace face = new RawLinkFace(strip, link1, link2);
	        face.IsFillFace = isFillFace;
	        face.IsRegionFillFace = isRegionFillFace;

	        // NOTE: judicious handling of mappingmaterial override: get it from the link
	        // only if we can find it and if there is a discrepancy
	        int matId = link1.GetAppliedMaterialId();
	        // The link's stored MaterialId is overwritten with the applied one when they differ,
	        // so later reads of the link agree with this face.
	        if (link1.MaterialId != matId)
	        {
		        link1.MaterialId = matId;
	        }

	        bool isMapped1 = false, isMapped2 = false;
	        GeoVector2D[] map1 = this.GetMappingCoordinatesForLink(link1, true, out isMapped1);
	        GeoVector2D[] map2 = this.GetMappingCoordinatesForLink(link2, true, out isMapped2);
	        // IsSpanMapped reflects only link1's mapping choice.
	        face.IsSpanMapped = isMapped1;
		
	        face.AppliedMaterialId = matId;
	        face.SubAssemblyName = link1.SubAssemblyBelongedTo.SubAssemblyDbEntity.Name;
	        face.SubAssemblyClassName = link1.SubAssemblyBelongedTo.SubAssemblyDbEntity.EitherClassOrMacroName;
	
	        face.Station = link1.CalculatedPoints[0].StationOffsetElevationToBaseline[0];

	        // NOTE: see GetLinksForY() to get more info about that not needing
	        // to calculate another GoesLeft
	        if (link1.GoesLeft)
	        {
		        // NOTE: mind your ordering otherwise normals will face different 
		        // directions and you will have unwanted effects on the structure's
		        // face (EX: Landscape Areas)
		        if (matId > 0)
		        {
			        face.PointIndexA = this.AddMeshPoint(link1.CalculatedPoints[1]);
			        face.PointIndexB = this.AddMeshPoint(link1.CalculatedPoints[0]);;

			        face.PointIndexC = this.AddMeshPoint(link2.CalculatedPoints[0]);;
			        face.PointIndexD = this.AddMeshPoint(link2.CalculatedPoints[1]);;

			        face.MapIndexA = this.AddMapPoint(map1[1]);
			        face.MapIndexB = this.AddMapPoint(map1[0]);

			        face.MapIndexC = this.AddMapPoint(map2[0]);
			        face.MapIndexD = this.AddMapPoint(map2[1]);
		        }
		        else
		        {
		            face.PointIndexA = this.AddMeshPoint(link1.CalculatedPoints[1]);
		            face.PointIndexB = this.AddMeshPoint(link2.CalculatedPoints[1]);
		
		            face.PointIndexC = this.AddMeshPoint(link2.CalculatedPoints[0]);
		            face.PointIndexD = this.AddMeshPoint(link1.CalculatedPoints[0]);

		            face.MapIndexA = this.AddMapPoint(map1[1]);
		            face.MapIndexB = this.AddMapPoint(map2[1]);

		            face.MapIndexC = this.AddMapPoint(map2[0]);
		            face.MapIndexD = this.AddMapPoint(map1[0]);
		        }
	        }
	        else
	        {
		        if (matId > 0)
		        {
			        face.PointIndexA = this.AddMeshPoint(link1.CalculatedPoints[0]);
			        face.PointIndexB = this.AddMeshPoint(link1.CalculatedPoints[1]);

			        face.PointIndexC = this.AddMeshPoint(link2.CalculatedPoints[1]);
			        face.PointIndexD = this.AddMeshPoint(link2.CalculatedPoints[0]);

			        face.MapIndexA = this.AddMapPoint(map1[0]);
			        face.MapIndexB = this.AddMapPoint(map1[1]);

			        face.MapIndexC = this.AddMapPoint(map2[1]);
			        face.MapIndexD = this.AddMapPoint(map2[0]);
		        }
		        else
		        {
		            face.PointIndexA = this.AddMeshPoint(link1.CalculatedPoints[0]);
		            face.PointIndexB = this.AddMeshPoint(link2.CalculatedPoints[0]);
		
		            face.PointIndexC = this.AddMeshPoint(link2.CalculatedPoints[1]);
		            face.PointIndexD = this.AddMeshPoint(link1.CalculatedPoints[1]);

		            face.MapIndexA = this.AddMapPoint(map1[0]);
		            face.MapIndexB = this.AddMapPoint(map2[0]);
		
		            face.MapIndexC = this.AddMapPoint(map2[1]);
		            face.MapIndexD = this.AddMapPoint(map1[1]);
		        }
	        }

	        return face;
        }

        /// <summary>
        /// Builds a triangle from link's second point to both points of nextLink, for one link
        /// fanning out to several at the next station. Span mapping is not allowed here, so texture
        /// coordinates come from each link's own mapping. Winding flips with the material id as in
        /// CreateRawLinkFace, and the left and right sides start from opposite orders. Only
        /// nextLink.PreviousLinkInStrip is set, because link already points at the first target
        /// through the quad made before.
        /// </summary>
        private void CreateFaceFillerPointToLinks(ExportCalculatedLink link, ExportCalculatedLink nextLink, bool isRegionFillFace)
        {
	        RawLinkFace face = new RawLinkFace(null, link, nextLink);
	        face.IsFillFace = true;
	        face.IsTriangle = true;
	        face.IsRegionFillFace = isRegionFillFace;
	
	        int matId = link.GetAppliedMaterialId();
	        if (link.MaterialId != matId)
	        {
		        link.MaterialId = matId;
	        }

	        bool isSpanMapped = false;
	        GeoVector2D[] map1 = this.GetMappingCoordinatesForLink(link, false, out isSpanMapped);
	        GeoVector2D[] map2 = this.GetMappingCoordinatesForLink(nextLink, false, out isSpanMapped);
	
	        face.AppliedMaterialId = matId;
	        face.SubAssemblyName = link.SubAssemblyBelongedTo.SubAssemblyDbEntity.Name;
	        face.SubAssemblyClassName = link.SubAssemblyBelongedTo.SubAssemblyDbEntity.EitherClassOrMacroName;
	
	        face.Station = link.CalculatedPoints[0].StationOffsetElevationToBaseline[0];

	        if (link.GoesLeft)
	        {
		        if (matId > 0)
		        {
			        face.PointIndexA = this.AddMeshPoint(link.CalculatedPoints[1]);
                    face.PointIndexB = this.AddMeshPoint(nextLink.CalculatedPoints[0]);
                    face.PointIndexC = this.AddMeshPoint(nextLink.CalculatedPoints[1]);

                    face.MapIndexA = this.AddMapPoint(map1[1]);
                    face.MapIndexB = this.AddMapPoint(map2[0]);
                    face.MapIndexC = this.AddMapPoint(map2[1]);
		        }
		        else
		        {
		            face.PointIndexA = this.AddMeshPoint(link.CalculatedPoints[1]);
                    face.PointIndexB = this.AddMeshPoint(nextLink.CalculatedPoints[1]);
                    face.PointIndexC = this.AddMeshPoint(nextLink.CalculatedPoints[0]);

                    face.MapIndexA = this.AddMapPoint(map1[1]);
                    face.MapIndexB = this.AddMapPoint(map2[1]);
                    face.MapIndexC = this.AddMapPoint(map2[0]);
		        }
	        }
	        else
	        {
		        if (matId > 0)
		        {
			        face.PointIndexA = this.AddMeshPoint(link.CalculatedPoints[1]);
			        face.PointIndexB = this.AddMeshPoint(nextLink.CalculatedPoints[1]);
			        face.PointIndexC = this.AddMeshPoint(nextLink.CalculatedPoints[0]);
	
			        face.MapIndexA = this.AddMapPoint(map1[1]);
			        face.MapIndexB = this.AddMapPoint(map2[1]);
			        face.MapIndexC = this.AddMapPoint(map2[0]);
		        }
		        else
		        {
			        face.PointIndexA = this.AddMeshPoint(link.CalculatedPoints[1]);
			        face.PointIndexB = this.AddMeshPoint(nextLink.CalculatedPoints[0]);
			        face.PointIndexC = this.AddMeshPoint(nextLink.CalculatedPoints[1]);

			        face.MapIndexA = this.AddMapPoint(map1[1]);
			        face.MapIndexB = this.AddMapPoint(map2[0]);
			        face.MapIndexC = this.AddMapPoint(map2[1]);
		        }
	        }

            nextLink.PreviousLinkInStrip = link;

	        this.fillerFaces.Add(face);
        }

        /// <summary>
        /// Builds a triangle from both points of link to nextLink's second point, for several links
        /// converging on one. Only link.NextLinkInStrip is set, because nextLink's
        /// PreviousLinkInStrip already holds the first converging link from the quad made before.
        /// </summary>
        private void CreateFaceFillerLinksToPoint(ExportCalculatedLink link, ExportCalculatedLink nextLink, bool isRegionFillFace)
        {
            RawLinkFace face = new RawLinkFace(null, link, nextLink);
            face.IsFillFace = true;
            face.IsTriangle = true;
            face.IsRegionFillFace = isRegionFillFace;
	
            int matId = link.GetAppliedMaterialId();
	        if (link.MaterialId != matId)
	        {
		        link.MaterialId = matId;
	        }

	        bool isSpanMapped = false;
	        GeoVector2D[] map1 = this.GetMappingCoordinatesForLink(link, false, out isSpanMapped);
	        GeoVector2D[] map2 = this.GetMappingCoordinatesForLink(nextLink, false, out isSpanMapped);
	
            face.AppliedMaterialId = matId;
            face.SubAssemblyName = link.SubAssemblyBelongedTo.SubAssemblyDbEntity.Name;
            face.SubAssemblyClassName = link.SubAssemblyBelongedTo.SubAssemblyDbEntity.EitherClassOrMacroName;
	
            face.Station = link.CalculatedPoints[0].StationOffsetElevationToBaseline[0];

            if (link.GoesLeft)
            {
	            if (matId > 0)
	            {
		            face.PointIndexA = this.AddMeshPoint(link.CalculatedPoints[1]);
		            face.PointIndexB = this.AddMeshPoint(link.CalculatedPoints[0]);
		            face.PointIndexC = this.AddMeshPoint(nextLink.CalculatedPoints[1]);

		            face.MapIndexA = this.AddMapPoint(map1[1]);
		            face.MapIndexB = this.AddMapPoint(map1[0]);
		            face.MapIndexC = this.AddMapPoint(map2[1]);
	            }
	            else
	            {
		            face.PointIndexA = this.AddMeshPoint(link.CalculatedPoints[1]);
		            face.PointIndexB = this.AddMeshPoint(nextLink.CalculatedPoints[1]);
		            face.PointIndexC = this.AddMeshPoint(link.CalculatedPoints[0]);

		            face.MapIndexA = this.AddMapPoint(map1[1]);
		            face.MapIndexB = this.AddMapPoint(map2[1]);
		            face.MapIndexC = this.AddMapPoint(map1[0]);
	            }
            }
            else
            {
	            if (matId > 0)
	            {
		            face.PointIndexA = this.AddMeshPoint(link.CalculatedPoints[0]);
		            face.PointIndexB = this.AddMeshPoint(link.CalculatedPoints[1]);
		            face.PointIndexC = this.AddMeshPoint(nextLink.CalculatedPoints[1]);

		            face.MapIndexA = this.AddMapPoint(map1[0]);
		            face.MapIndexB = this.AddMapPoint(map1[1]);
		            face.MapIndexC = this.AddMapPoint(map2[1]);
	            }
	            else
	            {
		            face.PointIndexA = this.AddMeshPoint(link.CalculatedPoints[0]);
		            face.PointIndexB = this.AddMeshPoint(nextLink.CalculatedPoints[1]);
		            face.PointIndexC = this.AddMeshPoint(link.CalculatedPoints[1]);

		            face.MapIndexA = this.AddMapPoint(map1[0]);
		            face.MapIndexB = this.AddMapPoint(map2[1]);
		            face.MapIndexC = this.AddMapPoint(map1[1]);
	            }
            }

            link.NextLinkInStrip = nextLink;

	        this.fillerFaces.Add(face);
        }

        /// <summary>
        /// Chooses span mapping, where U runs across a subassembly's whole link sequence, only when
        /// the link has no mapping match of its own, the caller allows it, and the link's
        /// subassembly has a match and a sequence that contains the link. Otherwise the link
        /// computes its own coordinates from the baseline start station and corridorLength, so this
        /// path also depends on corridorLength being set.
        /// </summary>
        public GeoVector2D[] GetMappingCoordinatesForLink(ExportCalculatedLink link, bool allowSpanMapping, out bool isSpanMapped)
        {
	        if (!link.HasMappingMatch && allowSpanMapping &&
		        link.SubAssemblyBelongedTo.HasMappingMatch &&
		        link.SubAssemblyBelongedTo.LinkSequence.Count > 0 &&
		        link.SubAssemblyBelongedTo.LinkSequence.Contains(link))
	        {
		        isSpanMapped = true;

		        int linkIndex = link.SubAssemblyBelongedTo.LinkSequence.IndexOf(link);

		        return this.GetSpanMappingCoordinatesForLink(link,
				        linkIndex,
				        link.SubAssemblyBelongedTo.UTile,
				        link.SubAssemblyBelongedTo.VTile
				        );
	        }
	        else
	        {
		        isSpanMapped = false;

		        return link.GetMappingCoordinates(this.BaseLine.StartStation, this.corridorLength);
	        }
        }

        private GeoVector2D[] GetSpanMappingCoordinatesForLink(ExportCalculatedLink link, int linkIndex, double u, double v)
        {
	        // The tile values are stored on the link as well as used here.
	        link.UTile = u;
	        link.VTile = v;

	        double span = link.SubAssemblyBelongedTo.LinkSequenceLength;

	        double lengthStart = 0.0;
	        double lengthEnd = 0.0;
	        // lengthStart sums the lengths of the links before this one, and lengthEnd also
	        // includes this link. For example, lengths 2, 3, 5 (span 10) with linkIndex 1 give 2
	        // and 5.
	        for (int s = 0; s < (linkIndex + 1); s++)
	        {
		        if (s == linkIndex)
		        {
			        lengthStart = lengthEnd;
		        }

		        lengthEnd += link.SubAssemblyBelongedTo.LinkSequence[s].GetLength();
	        }

	        GeoVector2D[] result = new GeoVector2D[] { new GeoVector2D(), new GeoVector2D() };

	        // A negative u acts as a repeat count, so X = len / span * |u|, giving 0.4 and 1.0 for
	        // u = -2. A positive u acts as a tile size, so X = len / u, giving 0.8 and 2.0 for u =
	        // 2.5.
	        if (u < 0.0)
	        {
		        result[0].X = ((lengthStart / span) * Math.Abs(u));
		        result[1].X = ((lengthEnd / span) * Math.Abs(u));
	        }
	        else
	        {
		        result[0].X = ((lengthStart / span) * (span / u));
		        result[1].X = ((lengthEnd / span) * (span / u));
	        }

	        // V is the distance along the baseline, scaled the same way. With station 150, start
	        // 100 and corridorLength 200, v = 10 gives 5 and v = -4 gives 1. Both ends share this
	        // value, so V only varies between the two links of a face.
	        double stationEnd = link.CalculatedPoints[0].StationOffsetElevationToBaseline[0];
	        double stationStart = stationEnd - this.BaseLine.StartStation;

	        if (v < 0.0)
	        {
		        result[0].Y = ((stationStart / this.corridorLength) * Math.Abs(v));
	        }
	        else
	        {
		        result[0].Y = ((stationStart / this.corridorLength) * (this.corridorLength / v));
	        }
		
	        result[1].Y = result[0].Y;

	        return result;
        }

	    //
	    // Link Collecting & Helpers
	    //

	    public IList<string> GetUniquePointCodes(string corridorCode)
	    {
		    // Collects each distinct code once, in the order first met station by station; the
		    // Hashtable compares keys case-sensitively, so codes that differ only in case are both
		    // kept.
		    List<string> uniqueCodes = new List<string>();
		    Hashtable codeCache = new Hashtable();
		
		    for (int s = 0; s < this.stations.Count; s++)
		    {
			    for (int sa = 0; sa < this.stations[s].Sections.Count; sa++)
			    {
				    IList<ExportCalculatedLink> links = this.stations[s].Sections[sa].GetCalculatedLinks(corridorCode);

				    for (int l = 0; l < links.Count; l++)
				    {
					    for (int p = 0; p < links[l].CalculatedPoints.Count; p++)
					    {
						    for (int pc = 0; pc < links[l].CalculatedPoints[p].CorridorCodes.Count; pc++)
						    {
							    if (!codeCache.Contains(links[l].CalculatedPoints[p].CorridorCodes[pc]))
							    {
								    codeCache.Add(links[l].CalculatedPoints[p].CorridorCodes[pc], true);
								    uniqueCodes.Add(links[l].CalculatedPoints[p].CorridorCodes[pc]);
							    }
						    }
					    }
				    }
			    }
		    }

		    return uniqueCodes;
	    }

	    /// <summary>
	    /// Returns the first non-duplicate line in list order with the given code, class and side
	    /// that is still open at its next end, or null. Code and class are compared
	    /// case-sensitively with the current culture, unlike the ignore-case invariant compare used
	    /// for duplicates.
	    /// </summary>
	    public RawFeatureLine FindUnconnectedToNextRawFeatureLine(
		    string pointCode, string className, bool isLeft)
	    {
		    for (int i = 0; i < this.rawFeatureLines.Count; i++)
		    {
			    RawFeatureLine line = this.rawFeatureLines[i];

			    if (!line.IsConnectedToNext &&
				    line.IsLeft == isLeft &&
				    string.Compare(line.PointCode, pointCode) == 0 &&
				    string.Compare(line.BareClassName, className) == 0 &&
				    line.DuplicateReference == null)
			    {
				    return line;
			    }
		    }

		    return null;
	    }

	    /// <summary>
	    /// Mirror of the search above, for lines still open at their previous end.
	    /// </summary>
	    public RawFeatureLine FindUnconnectedToPreviousRawFeatureLine(
		    string pointCode, string className, bool isLeft)
	    {
		    for (int i = 0; i < this.rawFeatureLines.Count; i++)
		    {
			    RawFeatureLine line = this.rawFeatureLines[i];

			    if (!line.IsConnectedToPrevious &&
				    line.IsLeft == isLeft &&
				    string.Compare(line.PointCode, pointCode) == 0 &&
				    string.Compare(line.BareClassName, className) == 0 &&
				    line.DuplicateReference == null)
			    {
				    return line;
			    }
		    }

		    return null;
	    }

	    /// <summary>
	    /// Same search without the class-name filter, so lines from any subassembly class qualify.
	    /// </summary>
	    public RawFeatureLine FindUnconnectedToNextRawFeatureLine(string pointCode, bool isLeft)
	    {
		    for (int i = 0; i < this.rawFeatureLines.Count; i++)
		    {
			    RawFeatureLine line = this.rawFeatureLines[i];

			    if (!line.IsConnectedToNext &&
				    line.IsLeft == isLeft &&
				    string.Compare(line.PointCode, pointCode) == 0 &&
				    line.DuplicateReference == null)
			    {
				    return line;
			    }
		    }

		    return null;
	    }

	    /// <summary>
	    /// Previous-end counterpart of the search above, likewise ignoring class name.
	    /// </summary>
	    public RawFeatureLine FindUnconnectedToPreviousRawFeatureLine(string pointCode, bool isLeft)
	    {
		    for (int i = 0; i < this.rawFeatureLines.Count; i++)
		    {
			    RawFeatureLine line = this.rawFeatureLines[i];

			    if (!line.IsConnectedToPrevious &&
				    line.IsLeft == isLeft &&
				    string.Compare(line.PointCode, pointCode) == 0 &&
				    line.DuplicateReference == null)
			    {
				    return line;
			    }
		    }

		    return null;
	    }

	    /// <summary>
	    /// Matches the first point's offset by exact double equality and returns the first
	    /// non-duplicate hit, or null.
	    /// </summary>
	    public RawFeatureLine FindNonDuplicateByOffset(double offset)
	    {
		    for (int i = 0; i < this.rawFeatureLines.Count; i++)
		    {
			    if (this.rawFeatureLines[i].DuplicateReference == null &&
				    this.rawFeatureLines[i].Points[0].Point.StationOffsetElevationToBaseline[1] == offset)
			    {
				    return this.rawFeatureLines[i];
			    }
		    }

		    return null;
	    }

	    /// <summary>
	    /// Depends on PerformLateralOrderingOfFeatureLines having run; returns null when no
	    /// non-duplicate line holds the index.
	    /// </summary>
	    public RawFeatureLine FindNonDuplicateByLateralIndex(int index)
	    {
		    for (int i = 0; i < this.rawFeatureLines.Count; i++)
		    {
			    if (this.rawFeatureLines[i].DuplicateReference == null &&
				    this.rawFeatureLines[i].LateralIndex == index)
			    {
				    return this.rawFeatureLines[i];
			    }
		    }

		    return null;
	    }

	    /// <summary>
	    /// Counts only strip faces from the link groups; filler faces are kept separately in
	    /// FillerFaces.
	    /// </summary>
	    public int GetTotalLinkStripFaceCount()
	    {
		    int result = 0;

		    for (int i = 0; i < this.linkGroups.Count; i++)
		    {
			    result += this.linkGroups[i].GetTotalFaceCount();
		    }

		    return result;
	    }

	    //
	    // Helpers
	    //

	    public ExportCalculatedLink GetFirstFaceGeneratingLink()
	    {
		    // Only the first station is asked; returns null when the strip has no stations.
		    if (this.stations.Count != 0)
		    {
			    return this.stations[0].GetFirstFaceGeneratingLink();
		    }
		
		    return null;
	    }

	    public bool IsEmpty
	    {
		    get
		    {
			    // The strip counts as empty when no station has an attached subassembly, even if
			    // stations exist.
			    int totalElements = 0;
			    for (int i = 0; i < this.stations.Count; i++)
			    {
				    totalElements += this.stations[i].Sections.Count;
			    }

			    if (totalElements == 0)
			    {
				    return true;
			    }
			
			    return false;
		    }
	    }

	    //
	    // Simple properties
	    //

	    private double corridorLength;

	    public List<ExportCorridorStation> Stations
	    {
		    get
		    {
			    return this.stations;
		    }
	    }

	    public List<RawFeatureLine> RawFeatureLines
	    {
		    get
		    {
			    return this.rawFeatureLines;
		    }
	    }

	    public List<RawFeatureLineGroup> RawFeatureLineGroups
	    {
		    get
		    {
			    return this.rawFeatureLineGroups;
		    }
	    }

	    public List<string> SiameseSubAssemblyNames
	    {
		    get
		    {
			    return this.siameseSubAssemblyNames;
		    }
	    }

	    public List<ExportCalculatedPoint> MeshPoints
	    {
		    get
		    {
			    return this.meshPoints;
		    }
	    }

	    public List<GeoVector2D> MapPoints
	    {
		    get
		    {
			    return this.mapPoints;
		    }
	    }

	    public List<RawLinkStripGroup> LinkGroups
	    {
		    get
		    {
			    return this.linkGroups;
		    }
	    }

	    public List<RawLinkFace> FillerFaces
	    {
		    get
		    {
			    return this.fillerFaces;
		    }
	    }

	    //
        // Export Element Overrides
        //

        public override ExportElementType ElementType
        {
            get
            {
                return ExportElementType.CorridorStrip;
            }
        }

        /// <summary>
        /// Write puts the type name string before the element data, while Read starts straight at
        /// the element data.
        /// </summary>
        public override void Write(BinaryWriter bw)
        {
            ExportElement.WriteBinString(bw, this.ElementType.ToString());
            this.WriteElementData(bw);
        }

        public override void Read(BinaryReader br)
        {
            this.ReadElementData(br);
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(base.AsString());

            sb.AppendFormat("Baseline           Index : {0}\n", this.BaseLineIndex);
            sb.AppendFormat("Region             Index : {0}\n", this.RegionIndex);
            sb.AppendFormat("Offset Baseline    Index : {0}\n", this.OffsetBaseLineIndex);

            if (this.NextStrip == null)
            {
                sb.AppendFormat("Next Strip               : none\n");
            }
            else
            {
                // BRO lists a neighbour's baseline, region and offset baseline indices, in that
                // order.
                sb.AppendFormat("Next Strip BRO     Index : {0}, {1}, {2}\n",
                    this.NextStrip.BaseLineIndex, this.NextStrip.RegionIndex, this.NextStrip.OffsetBaseLineIndex);
            }

            if (this.PreviousStrip == null)
            {
                sb.AppendFormat("Previous Strip           : none\n");
            }
            else
            {
                sb.AppendFormat("Previous Strip BRO Index : {0}, {1}, {2}\n",
                    this.PreviousStrip.BaseLineIndex, this.PreviousStrip.RegionIndex, this.PreviousStrip.OffsetBaseLineIndex);
            }

	        // This flag is only ever set to true, by AddRawFeaturelinePoint.
	        sb.AppendFormat("\nHad any Siamese Points   : {0}\n", this.HadSiameseRawFeatureLinePoints);

            return sb.ToString();
        }

        //
        // Export Parent Feedback Composition
        //

	    public ExportBaseBaseLine BaseLine { get; set; }
	    public ExportBaseLineRegion Region { get; set; }
	    public ExportCorridor ParentCorridor { get; set; }

	    //
	    // Vesper Tags
	    //

	    private readonly VesperTagCivil3DCorridorSurfacePointCodes pointCodesTag = new
		    VesperTagCivil3DCorridorSurfacePointCodes();

	    public VesperTagCivil3DCorridorSurfacePointCodes PointCodesTag
	    {
		    get
		    {
			    return this.pointCodesTag;
		    }
	    }

	    /// <summary>
	    /// Filled by AddMeshPoint with station, offset and elevation per new vertex, so entry i
	    /// describes MeshPoints[i]; the point-codes tag above gets one delimited code string per
	    /// vertex in the same order.
	    /// </summary>
	    private readonly VesperTagCivil3DCorridorSurfaceStationsOffsetsElevations soeTag = new
		    VesperTagCivil3DCorridorSurfaceStationsOffsetsElevations();

	    public VesperTagCivil3DCorridorSurfaceStationsOffsetsElevations SoeTag
	    {
		    get
		    {
			    return this.soeTag;
		    }
	    }
    }
}
