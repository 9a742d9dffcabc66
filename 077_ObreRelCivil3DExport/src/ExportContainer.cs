/*
 * Collects the Civil 3D items gathered for one export (surfaces, sites, point groups and
 * corridors), saves them to a binary file and loads them back, and turns corridor contents into
 * Vesper shapes and triangle meshes. Save writes a header of options followed by each element, and
 * Load reads the same layout back in the same order. Load then runs ReconstructIntegrity on each
 * corridor, which rebuilds the links from applied sub-assemblies to their baselines through the
 * shared uniqueBaseBaselines map. Each VesperGen method walks the corridor elements, appends new
 * elements to the given VesperData and returns a count. Several of them call GenerateStrips only
 * when a corridor has no strips yet, so the first such call decides the strips that all later
 * calls reuse.
 */
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AECC.Interop.Land;

using ObreRel.Civil3D.Helpers;
using ObreRel.Civil3D.Visitors;
using ObreRel.Data.Vesper;
using ObreRel.Core.Geo;

namespace ObreRel.Civil3D.Export
{	
	/// <summary>
	/// Only the elements list and the option values are written by Save; the gap-assembly and
	/// fingerprint tables are exposed but neither filled, saved nor loaded in this class.
	/// </summary>
	public class ExportContainer
	{
		/// <summary>
		/// Returns the live list, so anything a caller adds here is what Save writes and what every
		/// VesperGen method and count property walks.
		/// </summary>
		public List<ExportElement> Elements
		{
			get { return elements; }
		}
		public Hashtable GapAssemblyNames
		{
			get { return gapAssemblyNames; }
		}
		public Hashtable FingerprintedBaseBaselines
		{
			get {return fingerprintedBaseBaselines;}
		}
		public Hashtable UniqueBaseBaselines
		{
			get { return uniqueBaseBaselines; }
		}
		/// <summary>
		/// Load appends to this list without clearing it, so loading twice into the same container
		/// leaves the elements of both files in it.
		/// </summary>
		private List<ExportElement> elements = new List<ExportElement>();
		private Hashtable gapAssemblyNames = new Hashtable();
		/// <summary>
		/// Only exposed through its property; nothing in this class adds to or reads from it.
		/// </summary>
		private	Hashtable fingerprintedBaseBaselines = new Hashtable();
		/*! WARNING
		 * Do not use this map to get an actual base-baseline hooked up to a sub-assembly unless
		 * you are Reconstructing Integrity after a Load!
		 * Map between base-baseline Unique ID and the Base-Baseline itself. This is needed to Reconstruct Integrity.
		 */
		private	Hashtable uniqueBaseBaselines = new Hashtable();
		
		/// <summary>
		/// Save and every VesperGen method dereference this, so it must be assigned before they
		/// run; Load replaces it with a fresh ExportOptions.
		/// </summary>
		public ExportOptions UserOptions {get; set;}
		/// <summary>
		/// Stored as the first string of the file; on Load the matcher configuration is read again
		/// from this path rather than from the export file itself.
		/// </summary>
		public string MaterialMatcherFile {get;set;} 

		/// <summary>
		/// Recomputed on every get by a full scan of the elements, counting those flagged
		/// IsSelected.
		/// </summary>
		public int SelectedElementsCount
		{
			get
			{
				int sCount = 0;
				for (int i = 0; i < elements.Count; ++i)
				{
					if (elements[i].IsSelected)
					{
						++sCount;
					}
				}
				return sCount;
			}
		}
		
		/// <summary>
		/// Counts only corridor elements; surfaces, sites and point groups are ignored.
		/// </summary>
		public int NumberOfCorridors
		{
			get
			{
				int numCorridors = 0;
				for (int i = 0; i < elements.Count; ++i)
				{
					if (elements[i].ElementType == ExportElementType.C3DCorridor)
					{
						++numCorridors;
					}
				}
				return numCorridors;
			}
		}
		/// <summary>
		/// Sums the baseline counts of all corridors, e.g. two corridors with 3 and 2 baselines
		/// give 5. The type check is what makes the cast to ExportCorridor yield a corridor rather
		/// than null.
		/// </summary>
		public int NumberOfCorridorBaselines
		{
			get
			{
				int numBaselines = 0;
				for (int i = 0; i < elements.Count; ++i)
				{
					if (elements[i].ElementType == ExportElementType.C3DCorridor)
					{
						ExportCorridor corridor = elements[i] as ExportCorridor;
						numBaselines += corridor.BaseLines.Count;
					}
				}
				return numBaselines;
			}
		}
		/// <summary>
		/// Counts, in every region of every baseline, only those base-baseline entries typed
		/// C3DOffsetBaseLine; other entry types are skipped. This uses the same filter as
		/// VesperGenOffsetBaselines, so the count matches how many offset baselines that method can
		/// try to turn into shapes.
		/// </summary>
		public int NumberOfCorridorOffsetBaselines
		{
			get
			{
				int numOffsetBaselines = 0;
				for (int i = 0; i < elements.Count; ++i)
				{
					if (elements[i].ElementType == ExportElementType.C3DCorridor)
					{
						ExportCorridor corridor = elements[i] as ExportCorridor;
						for (int j = 0; j < corridor.BaseLines.Count; ++j)
						{
							for (int k = 0; k < corridor.BaseLines[j].Regions.Count; ++k)
							{
								for (int l = 0; l < corridor.BaseLines[j].Regions[k].OffsetBaselines.BaseBaseLines.Count; ++l)
								{
									if (corridor.BaseLines[j].Regions[k].OffsetBaselines.BaseBaseLines[l].ElementType == ExportElementType.C3DOffsetBaseLine)
									{
										++numOffsetBaselines;
									}
								}
							}
						}
					}
				}
				return numOffsetBaselines;
			}
		}
		
		/// <summary>
		/// FileMode.Create overwrites any existing file. The order of writes below is the file
		/// layout and must match Load exactly. Load reads a type-name string before calling each
		/// element's Read, so each element's Write output has to start with that string.
		/// </summary>
		public void Save(string fileName)
		{
			using (BinaryWriter writer = new BinaryWriter(File.Open(fileName, FileMode.Create))) 
			{
				// Header order is matcher path, UseShift as a bool, the two shifts read back as
				// doubles, then drawing name, drawing path and top corridor code.
				ExportElement.WriteBinString( writer, MaterialMatcherFile );
				writer.Write(UserOptions.UseShift);
				writer.Write(UserOptions.SceneShiftX);
				writer.Write(UserOptions.SceneShiftY);
				ExportElement.WriteBinString( writer, UserOptions.DrawingFileName );
		        ExportElement.WriteBinString( writer, UserOptions.DrawingFilePath );
		        ExportElement.WriteBinString( writer, UserOptions.TopCorridorCode );

                // The element count goes first as an Int32 because Load uses it as its loop bound.
                writer.Write(elements.Count);
	        	for (int i = 0; i < elements.Count; ++i)
	        	{
                    elements[i].Write(writer);
	        	}
			}
		}
		
		/// <summary>
		/// Opens an existing file with FileMode.Open and rebuilds UserOptions from the header
		/// before reading elements. Corridors are added only after ReconstructIntegrity succeeds;
		/// if it throws, the elements read so far stay in the list and the rest of the file is not
		/// read.
		/// </summary>
		public void Load(string fileName)
		{
			using (BinaryReader reader = new BinaryReader(File.Open(fileName, FileMode.Open))) 
			{
				UserOptions = new ExportOptions();
				this.MaterialMatcherFile = ExportElement.ReadBinString( reader );
				// The matcher is configured right after its path is read, before the rest of the
				// header.
				this.UserOptions.MaterialMatcher.ReadConfiguration( this.MaterialMatcherFile ); 
				this.UserOptions.UseShift = reader.ReadBoolean();
				this.UserOptions.SceneShiftX = reader.ReadDouble();
				this.UserOptions.SceneShiftY = reader.ReadDouble();
				// These three strings are read in the order Save wrote them; reordering either
				// side shifts every later field.
				string drawingName = ExportElement.ReadBinString(reader);
				string drawingPath = ExportElement.ReadBinString(reader);
				string topCode = ExportElement.ReadBinString(reader);
				this.UserOptions.DrawingFileName = drawingName;
				this.UserOptions.DrawingFilePath = drawingPath;
				this.UserOptions.TopCorridorCode = topCode;
					
				int numElements = reader.ReadInt32();
				for (int i = 0; i < numElements; ++i)
				{
					string elemType = ExportElement.ReadBinString(reader);
					// Only these four type names are recognised. For any other name no element
					// data is consumed, so Save must not emit elements of other types for the file
					// to load back.
					switch (elemType)
					{
						case "C3DSurface":
							ExportSurface expSurf = new ExportSurface();
							expSurf.Read(reader);
							elements.Add( expSurf );
							break;
						case "C3DSite":
							ExportSite expSite = new ExportSite();
							expSite.Read(reader);
							elements.Add( expSite );
							break;
						case "C3DPointGroup":
							ExportPointGroup expPtG = new ExportPointGroup();
							expPtG.Read(reader);
							elements.Add( expPtG );
							break;
						// uniqueBaseBaselines is shared by all corridors in the file, so a
						// sub-assembly can resolve to a baseline of a corridor loaded earlier, and
						// baseline IDs have to be unique across the whole file.
						case "C3DCorridor":
							ExportCorridor expCor = new ExportCorridor();
							expCor.Read( reader );
                            // Here we reconstruct dependent data we had left intentionally un-written in order to
                            // not bloat both the memory footprint as well as the file size.
                            this.ReconstructIntegrity( expCor );
							elements.Add( expCor );
							break;
					}
				}
			}
		}

        /// <summary>
        /// Works in two passes. The first registers every baseline, and every base-baseline entry
        /// in each region, by UniqueId. The second collects all applied sub-assemblies and sets
        /// BaselineHookedTo from their stored ID. Lookups see only IDs registered so far, from this
        /// corridor and earlier ones, so a reference to a baseline of a corridor later in the file
        /// throws.
        /// </summary>
        private void ReconstructIntegrity( ExportCorridor corridor )
        {
            // Reconstruct Map between base-baseline unique ID and the actual Base-Baseline
            for (int i = 0; i < corridor.BaseLines.Count; ++i)
            {
                int baselineUniqueId = corridor.BaseLines[i].UniqueId;
                // An ID of -1 counts as unset. A plain Exception is thrown, which ends Load part
                // way through.
                if (baselineUniqueId == -1)
                {
                    throw new Exception("Reconstruction: baseline unique ID == -1");
                }
                // Hashtable.Add throws on a duplicate key, so this guard keeps the first object
                // registered under an ID and silently ignores later ones.
                if ( !( uniqueBaseBaselines.ContainsKey(baselineUniqueId) ) )
                {
                    uniqueBaseBaselines.Add(baselineUniqueId, corridor.BaseLines[i]);
                }
                for (int j = 0; j < corridor.BaseLines[i].Regions.Count; ++j)
                {
                    // All entries of the region's base-baseline list are registered whatever their
                    // ElementType, unlike NumberOfCorridorOffsetBaselines, which counts only
                    // offset ones.
                    for (int k = 0; k < corridor.BaseLines[i].Regions[j].OffsetBaselines.BaseBaseLines.Count; ++k)
                    {
                        int offsetBaselineId = corridor.BaseLines[i].Regions[j].OffsetBaselines.BaseBaseLines[k].UniqueId;
                        if (offsetBaselineId == -1)
                        {
                            throw new Exception("Reconstruction: offset baseline unique ID == -1!");
                        }
                        if ( !( uniqueBaseBaselines.ContainsKey(offsetBaselineId) ) )
                        {
                            uniqueBaseBaselines.Add( offsetBaselineId, corridor.BaseLines[i].Regions[j].OffsetBaselines.BaseBaseLines[k] );
                        }
                    }
                }
            }
            // Next up, Reconstruct the Base-baseline - Sub Assembly Mapping
            List<ExportAppliedSubAssembly> allApSubasses =
                new List<ExportAppliedSubAssembly>();
            // Sub-assemblies come from two places, the station-based applied assemblies of each
            // baseline and the applied assemblies of each region; both go into one list so they
            // get the same lookup.
            for (int i = 0; i < corridor.BaseLines.Count; ++i )
            {
                for (int j = 0; j < corridor.BaseLines[i].AppliedAssembliesByStation.Count; ++j)
                {
                    for (int k = 0; k < corridor.BaseLines[i].AppliedAssembliesByStation[j].AppliedSubassemblies.AppliedSubAssemblies.Count; ++k)
                    {
                        allApSubasses.Add(corridor.BaseLines[i].AppliedAssembliesByStation[j].AppliedSubassemblies.AppliedSubAssemblies[k]);
                    }
                }

                for (int j = 0; j < corridor.BaseLines[i].Regions.Count; ++j)
                {
                    for (int k = 0; k < corridor.BaseLines[i].Regions[j].AppliedAssemblies.AppliedAssemblies.Count; ++k)
                    {
                        for (int l = 0; l < corridor.BaseLines[i].Regions[j].AppliedAssemblies.AppliedAssemblies[k].AppliedSubassemblies.AppliedSubAssemblies.Count; ++l)
                        {
                            allApSubasses.Add(corridor.BaseLines[i].Regions[j].AppliedAssemblies.AppliedAssemblies[k].AppliedSubassemblies.AppliedSubAssemblies[l]);
                        }
                    }
                }
            }
            // Every collected sub-assembly must carry an ID registered above, otherwise Load is
            // aborted. The map holds both baselines and region base-baselines, and the as-cast
            // assigns null for any entry that is not an ExportBaseBaseLine.
            for (int i = 0; i < allApSubasses.Count; ++i)
            {
                int baselineUniqueId = allApSubasses[i].BaselineHookedToUniqueId;
                if ( !(uniqueBaseBaselines.ContainsKey(baselineUniqueId)) )
                {
                    throw new Exception("Reconstruction: baseline unique ID not found!");
                }
                allApSubasses[i].BaselineHookedTo = uniqueBaseBaselines[baselineUniqueId] as ExportBaseBaseLine;
            }
        }
		/// <summary>
		/// Builds one shape per corridor baseline from VesperGenShape, named after the corridor
		/// plus ",BL" and the baseline index. A null shape is skipped and not counted. For example,
		/// corridor "Road" with two baselines that both produce shapes adds "Road,BL0" and
		/// "Road,BL1" and returns 2.
		/// </summary>
		public int VesperGenBaselines(VesperData vData, string topCode)
		{
			int numBaselines = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					for (int j = 0; j < corridor.BaseLines.Count; ++j)
					{
						ExportBaseLine expBL = corridor.BaseLines[j]; 
						VesperShape vShape = expBL.VesperGenShape(this.UserOptions, corridor.Name + ",BL" + j);
						if (vShape != null)
						{
							// The knot count comes from the finished shape. The 0 marks a main
							// baseline (VesperGenOffsetBaselines passes 1), and the two -1 values
							// leave the offset and region indices unset. topCode fills both code
							// arguments.
							VesperTagCivil3DCorridorBaseLine tag =
								new VesperTagCivil3DCorridorBaseLine( vShape.TotalKnotCount,
							                                         0,
							                                         j,
							                                         -1,
							                                         -1,
							                                      	expBL.UniqueId,
							                                         expBL.Name,
							                                         expBL.Description,
							                                         expBL.AlignmentName,
							                                         expBL.ProfileName,
							                                         corridor.Handle,
							                                         corridor.Name,
							                                         corridor.LayerName,
							                                         topCode,
							                                         topCode,
							                                         expBL.Regions.Count,
							                                         expBL.StartStation,
							                                         expBL.EndStation );
							// One region child tag is added per region, matching the region count
							// already passed to the tag, each with the region index,
							// applied-assembly count, assembly name and station range.
							for (int k = 0; k < expBL.Regions.Count; ++k)
							{
								tag.AddElement( new VesperTagCivil3DCorridorRegion( k,
								                                                   expBL.Regions[k].AppliedAssemblies.AppliedAssemblies.Count,
							    													expBL.Regions[k].Name,
											                                        expBL.Regions[k].Description,
											                                        expBL.Regions[k].AssemblyDbEntity.Name,
											                                        expBL.Regions[k].StartStation,
											                                        expBL.Regions[k].EndStation ) );
							}
							// The tag is attached before the shape is added to vData, so the shape
							// never appears in vData without its tag.
							vShape.AddElement( tag );
							vData.Elements.Add( vShape );
							++numBaselines;
						}
					}
				}
			}
			return numBaselines;
		}
		/// <summary>
		/// Same pattern for offset baselines, walking corridor, baseline j, region k and
		/// base-baseline entry l. The shape name carries only l, so names such as "Road,OBL0" can
		/// repeat across regions and baselines; the tag carries j, l and k, which together identify
		/// the source.
		/// </summary>
		public int VesperGenOffsetBaselines(VesperData vData, string topCode)
		{
			int numOffsetBaselines = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					for (int j = 0; j < corridor.BaseLines.Count; ++j)
					{
						for (int k = 0; k < corridor.BaseLines[j].Regions.Count; ++k)
						{
							for (int l = 0; l < corridor.BaseLines[j].Regions[k].OffsetBaselines.BaseBaseLines.Count; ++l)
							{
								// Only C3DOffsetBaseLine entries are exported here; the type check
								// is what lets the cast below yield an ExportOffsetBaseLine.
								if (corridor.BaseLines[j].Regions[k].OffsetBaselines.BaseBaseLines[l].ElementType == ExportElementType.C3DOffsetBaseLine)
								{
									ExportOffsetBaseLine expOBL = corridor.BaseLines[j].Regions[k].OffsetBaselines.BaseBaseLines[l] as ExportOffsetBaseLine;
									VesperShape vShape = expOBL.VesperGenShape(this.UserOptions, corridor.Name + ",OBL" + l);
									if (vShape != null)
									{
										// The region count argument is 0 here, and no region child
										// tags are added to offset-baseline tags.
										VesperTagCivil3DCorridorBaseLine tag =
											new VesperTagCivil3DCorridorBaseLine( vShape.TotalKnotCount,
							                                         1,//one is for offset
							                                         j,//base-baseline index
							                                         l,//offset index
							                                         k,//region index
							                                      	expOBL.UniqueId,
							                                         expOBL.Name,
							                                         expOBL.Description,
							                                         expOBL.AlignmentName,
							                                         expOBL.ProfileName,
							                                         corridor.Handle,
							                                         corridor.Name,
							                                         corridor.LayerName,
							                                         topCode,
							                                         topCode,
							                                         0,
							                                         expOBL.StartStation,
							                                         expOBL.EndStation );
										vShape.AddElement( tag );
										vData.Elements.Add( vShape );
										++numOffsetBaselines;
									}
								}
							}
						}
					}
				}
			}
			return numOffsetBaselines;
		}
		/// <summary>
		/// Builds one shape per strip and raw feature-line group, named with corridor, strip index,
		/// group index and the group's point code. The shape is added only if it ends up with at
		/// least one spline, and the return value counts shapes, not splines.
		/// </summary>
		public int VesperGenFeaturelines(VesperData vData, string topCode, SurfaceMaterialMatcher materialMatcher)
		{
			int numFeaturelines = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					// Strips are generated only when the corridor has none, using the topCode and
					// matcher of this call; if another method generated them first, its arguments
					// decided them.
					if (corridor.Strips.Count == 0)
					{
						corridor.GenerateStrips(topCode, materialMatcher);
					}
					for (int j = 0; j < corridor.Strips.Count; ++j)
					{
						for (int k = 0; k < corridor.Strips[j].RawFeatureLineGroups.Count; ++k)
						{
							VesperShape vShape = new VesperShape();
							vShape.Name = corridor.Name + ",FL,ST" + j + ",G" + k + "," + corridor.Strips[j].RawFeatureLineGroups[k].PointCode;

							for (int mIndex = 0; mIndex < corridor.Strips[j].RawFeatureLineGroups[k].RawFeatureLines.Count; ++mIndex)
							{
								// Feature lines with a DuplicateReference set are skipped, as are
								// lines with a single point, which could never form a spline.
								if (corridor.Strips[j].RawFeatureLineGroups[k].RawFeatureLines[mIndex].DuplicateReference == null &&
								   corridor.Strips[j].RawFeatureLineGroups[k].RawFeatureLines[mIndex].Points.Count > 1) // ignore feature lines with just one point
								{
									VesperSpline vSpline = new VesperSpline(false);
									for (int nIndex = 0; nIndex < corridor.Strips[j].RawFeatureLineGroups[k].RawFeatureLines[mIndex].Points.Count; ++nIndex)
									{
										RawFeatureLinePoint fPoint = corridor.Strips[j].RawFeatureLineGroups[k].RawFeatureLines[mIndex].Points[nIndex];
										// Gap points split a feature line into separate splines,
										// and only pieces with at least two knots are kept. For
										// example, P1,P2,gap,P3,gap,P4,P5 yields [P1,P2], drops
										// [P3], and leaves [P4,P5] to be added after the loop.
										if (fPoint.IsGap)
										{
											if (vSpline.Knots.Count > 1) // ignore gaps at the end or beginning, which means vSpline has just one point
											{
												vShape.Splines.Add(vSpline);
											}
											vSpline = new VesperSpline(false);
										}
										else
										{
											// The scene shift is passed to the knot rather than
											// added to the coordinates here, whereas the mesh code
											// adds it to vertex X and Y directly.
											vSpline.Knots.Add(new VesperSplineKnot(
												new GeoVector3D(
													fPoint.Point.BaselineXYZ[0],
													fPoint.Point.BaselineXYZ[1],
													fPoint.Point.BaselineXYZ[2]
												),
												this.UserOptions.SceneShiftX,
												this.UserOptions.SceneShiftY
											));// FL unchecked for null.
										}
									}
									// Adds the last piece, which is not followed by a gap point to
									// trigger the add inside the loop.
									if (vSpline.Knots.Count > 1)
									{
										vShape.Splines.Add(vSpline);
									}
								}
							}							
							if (vShape.Splines.Count > 0)
							{
								// Baseline kinds map to 0 main, 1 offset and 2 hardcoded offset;
								// any other element type leaves -1. The mesh method uses the same
								// mapping.
								int baselineType = -1;
								switch (corridor.Strips[j].BaseLine.ElementType)
								{
									case ExportElementType.C3DBaseLine:
										baselineType = 0;
										break;
									case ExportElementType.C3DOffsetBaseLine:
										baselineType = 1;
										break;
									case ExportElementType.C3DHardcodedOffsetBaseLine:
										baselineType = 2;
										break;
								}
								// The assembly name is looked up on the main baseline at the
								// strip's BaseLineIndex and region at its RegionIndex, so both
								// indices must be in range for corridor.BaseLines; the station
								// range comes from the strip's own Region.
								VesperTagCivil3DCorridorFeatureLine tag =
									new VesperTagCivil3DCorridorFeatureLine( vShape.TotalKnotCount,
										corridor.Strips[j].RawFeatureLineGroups[k].PointCode,
					                                         baselineType,
					                                         corridor.Strips[j].BaseLineIndex,
					                                         corridor.Strips[j].OffsetBaseLineIndex,
					                                         corridor.Strips[j].RegionIndex,
					                                      	 corridor.BaseLines[corridor.Strips[j].BaseLineIndex].Regions[corridor.Strips[j].RegionIndex].AssemblyDbEntity.Name,
					                                         corridor.Handle,
					                                         corridor.Name,
					                                         corridor.LayerName,
					                                         topCode,
					                                         topCode,
					                                         corridor.Strips[j].Region.StartStation,
					                                         corridor.Strips[j].Region.EndStation );
								vShape.AddElement( tag );
								vData.Elements.Add( vShape );
								++numFeaturelines;
							}
						}
					}
				}
			}
			return numFeaturelines;
		}
		/// <summary>
		/// Builds one triangle mesh per strip, named with the corridor name and ",ST" plus the
		/// strip index. Strips whose link faces total 0 are skipped, even if they have filler
		/// faces. Per-triangle status and data lists are filled in step with vMesh.Faces, so entry
		/// i of every list describes face i. Returns the number of meshes added.
		/// </summary>
		public int VesperGenCorridorMeshes(VesperData vData, string topCode, SurfaceMaterialMatcher materialMatcher)
		{
			int numCorridorMeshes = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					if (corridor.Strips.Count == 0)
					{
						corridor.GenerateStrips(topCode, materialMatcher);
					}
					for (int j = 0; j < corridor.Strips.Count; ++j)
					{
						ExportCorridorStrip eStrip = corridor.Strips[j];
						if (eStrip.GetTotalLinkStripFaceCount() == 0)
						{
							continue;
						}
						VesperTriangleMesh vMesh = new VesperTriangleMesh();
						vMesh.Name = corridor.Name + ",ST" + j;
						// Face point indices refer to positions in MeshPoints, so vertices are
						// added in that order; the scene shift is added to X and Y here.
						IList<ExportCalculatedPoint> mPoints = eStrip.MeshPoints;
						for (int k = 0; k < mPoints.Count; ++k)
						{
							vMesh.Vertices.Add( new GeoVector3D(
								mPoints[k].BaselineXYZ[0] + this.UserOptions.SceneShiftX,
								mPoints[k].BaselineXYZ[1] + this.UserOptions.SceneShiftY,
								mPoints[k].BaselineXYZ[2] ) );
						}
						// Texture vertices are taken from MapPoints in order with Z fixed at 0, so
						// the map indices in the faces refer to this order.
						IList<GeoVector2D> uvPoints = eStrip.MapPoints;
						for (int k = 0; k < uvPoints.Count; ++k)
						{
							vMesh.TextureVertices.Add( new GeoVector3D(
								uvPoints[k].X,
								uvPoints[k].Y,
								0.0 ) );
						}
						// Both objects are created per strip, so each mesh gets its own status and
						// data lists.
						VesperTagCivil3DCorridorSurfaceFaceData fData = new VesperTagCivil3DCorridorSurfaceFaceData();
						VesperTagCivil3DCorridorSurfaceFaceStatus fStatus = new VesperTagCivil3DCorridorSurfaceFaceStatus();
						for (int k = 0; k < eStrip.LinkGroups.Count; ++k)
						{
							for (int l = 0; l < eStrip.LinkGroups[k].Strips.Count; ++l)
							{
								for (int m = 0; m < eStrip.LinkGroups[k].Strips[l].Faces.Count; ++m)
								{
									// Each link face is a quad A,B,C,D split into triangles ABC
									// and CDA, so every per-face list gets two entries. Status 1
									// marks a normal link face and -1 one whose Link1 is
									// overshadowed.
									RawLinkFace rFace = eStrip.LinkGroups[k].Strips[l].Faces[m];
									if (rFace.Link1.IsOvershadowed)
									{
										fStatus.Status.Add(-1);
										fStatus.Status.Add(-1);
									}
									else
									{
										fStatus.Status.Add(1);
										fStatus.Status.Add(1);
									}

									// The signed material ID is stored in the face data, while the
									// faces get its absolute value, e.g. -3 is recorded as -3 and
									// the two triangles use 3.
									int matId = rFace.Link1.MaterialId;
									fData.AppliedMaterialId.Add(matId);
									fData.AppliedMaterialId.Add(matId);
									matId = Math.Abs(matId);
									// Both triangles take Link1's codes, while the tiling entries
									// come from Link1 for the first triangle and Link2 for the
									// second.
									fData.LinkCodes.Add(rFace.Link1.GetCodesAsDelimitedString());
									fData.LinkCodes.Add(rFace.Link1.GetCodesAsDelimitedString());
									fData.Station.Add(rFace.Station);
									fData.Station.Add(rFace.Station);
									fData.SubAssemblyName.Add(rFace.SubAssemblyName);
									fData.SubAssemblyName.Add(rFace.SubAssemblyName);
									fData.SubAssemblyClassName.Add(rFace.SubAssemblyClassName);
									fData.SubAssemblyClassName.Add(rFace.SubAssemblyClassName);
									fData.IsSpanMapped.Add(rFace.IsSpanMapped);
									fData.IsSpanMapped.Add(rFace.IsSpanMapped);
									fData.Tiling.Add(new GeoVector2D( rFace.Link1.UTile, rFace.Link1.VTile));
									fData.Tiling.Add(new GeoVector2D( rFace.Link2.UTile, rFace.Link2.VTile));
									vMesh.Faces.Add(new VesperTriangleFace( rFace.PointIndexA, rFace.PointIndexB, rFace.PointIndexC, matId ));
									vMesh.Faces.Add(new VesperTriangleFace( rFace.PointIndexC, rFace.PointIndexD, rFace.PointIndexA, matId ));
									vMesh.TextureFaces.Add(new VesperTextureFace( rFace.MapIndexA, rFace.MapIndexB, rFace.MapIndexC ));
									vMesh.TextureFaces.Add(new VesperTextureFace( rFace.MapIndexC, rFace.MapIndexD, rFace.MapIndexA ));
								}
							}
						}
						// Filler faces can be triangles or quads. Their status starts at 2 for a
						// quad or 3 for a triangle, adds 2 for a region fill and is negated when
						// Link1 is overshadowed, e.g. an overshadowed region-fill triangle gives
						// -(3+2) = -5. This keeps them apart from link faces, whose status is ±1.
						for (int k = 0; k < eStrip.FillerFaces.Count; ++k)
						{
							RawLinkFace fillFace = eStrip.FillerFaces[k];
							int status = 2;
							if (fillFace.IsTriangle)
							{
								status = 3;
							}
							if (fillFace.IsRegionFillFace)
							{
								status += 2;
							}
							if (fillFace.Link1.IsOvershadowed)
							{
								status *= -1;
							}
							// A triangle adds one entry to each list and a quad adds two, matching
							// the one or two faces pushed below.
							fStatus.Status.Add(status);
							if (!fillFace.IsTriangle)
							{
								fStatus.Status.Add(status);
							}

							int matId = fillFace.Link1.MaterialId;
							fData.AppliedMaterialId.Add(matId);
							if (!fillFace.IsTriangle)
							{
								fData.AppliedMaterialId.Add(matId);
							}
							matId = Math.Abs(matId);
							// For a quad's second triangle the codes come from Link2, unlike link
							// faces, where both triangles use Link1's codes.
							fData.LinkCodes.Add(fillFace.Link1.GetCodesAsDelimitedString());
							if (!fillFace.IsTriangle)
							{
								fData.LinkCodes.Add(fillFace.Link2.GetCodesAsDelimitedString());
							}
							fData.Station.Add(fillFace.Station);
							if (!fillFace.IsTriangle)
							{
								fData.Station.Add(fillFace.Station);
							}
							fData.SubAssemblyName.Add(fillFace.SubAssemblyName);
							if (!fillFace.IsTriangle)
							{
								fData.SubAssemblyName.Add(fillFace.SubAssemblyName);
							}
							fData.SubAssemblyClassName.Add(fillFace.SubAssemblyClassName);
							if (!fillFace.IsTriangle)
							{
								fData.SubAssemblyClassName.Add(fillFace.SubAssemblyClassName);
							}
							fData.IsSpanMapped.Add(fillFace.IsSpanMapped);
							if (!fillFace.IsTriangle)
							{
								fData.IsSpanMapped.Add(fillFace.IsSpanMapped);
							}
							fData.Tiling.Add(new GeoVector2D( fillFace.Link1.UTile, fillFace.Link1.VTile));
							if (!fillFace.IsTriangle)
							{
								fData.Tiling.Add(new GeoVector2D( fillFace.Link2.UTile, fillFace.Link2.VTile));
							}
							// Triangle ABC is always added; CDA, and so D and MapIndexD, is used
							// only for quads.
							vMesh.Faces.Add(new VesperTriangleFace( fillFace.PointIndexA, fillFace.PointIndexB, fillFace.PointIndexC, matId ));
							vMesh.TextureFaces.Add(new VesperTextureFace( fillFace.MapIndexA, fillFace.MapIndexB, fillFace.MapIndexC ));
							if (!fillFace.IsTriangle)
							{
								vMesh.Faces.Add(new VesperTriangleFace( fillFace.PointIndexC, fillFace.PointIndexD, fillFace.PointIndexA, matId ));
								vMesh.TextureFaces.Add(new VesperTextureFace( fillFace.MapIndexC, fillFace.MapIndexD, fillFace.MapIndexA ));
							}
						}
						// Same 0/1/2 mapping as in VesperGenFeaturelines, with -1 for any other
						// type.
						int baselineType = -1;
						switch (eStrip.BaseLine.ElementType)
						{
							case ExportElementType.C3DBaseLine:
								baselineType = 0;
								break;
							case ExportElementType.C3DOffsetBaseLine:
								baselineType = 1;
								break;
							case ExportElementType.C3DHardcodedOffsetBaseLine:
								baselineType = 2;
								break;
						}
						// Records the strip's station count, the corridor's total strip count, the
						// strip's indices and baseline identity, and the region's assembly name
						// and station range.
						VesperTagCivil3DCorridorSurface surfaceTag =
							new VesperTagCivil3DCorridorSurface( eStrip.Stations.Count,
							                                    corridor.Strips.Count,
							                                    eStrip.RegionIndex,
					                                         	baselineType,
					                                         	eStrip.BaseLineIndex,
					                                         	eStrip.OffsetBaseLineIndex,
							                                    eStrip.BaseLine.UniqueId,	
			                                         			corridor.Handle,
			                                         			corridor.Name,
			                                         			corridor.Description,
			                                         			eStrip.BaseLine.AlignmentName,
			                                         			eStrip.BaseLine.ProfileName,
			                                         			corridor.LayerName,
			                                         			topCode,
			                                         			eStrip.Region.AssemblyDbEntity.Name,
			                                         			eStrip.Region.StartStation,
			                                         			eStrip.Region.EndStation );
						// Five elements are attached in this order: surface tag, the strip's
						// SoeTag and PointCodesTag, then the per-face status and data built above.
						vMesh.Elements.Add( surfaceTag );
						vMesh.Elements.Add( eStrip.SoeTag );
						vMesh.Elements.Add( eStrip.PointCodesTag );
						vMesh.Elements.Add( fStatus );
						vMesh.Elements.Add( fData );
						vData.Elements.Add( vMesh );
						++numCorridorMeshes;
					}
				}
			}
			return numCorridorMeshes;
		}
		/// <summary>
		/// For each region, asks it for the calculated links matching code, taken from shapes or
		/// from linkage as fromShapes selects. One shape is made per region with at least one link,
		/// named e.g. "Road Lnk-S,BL0,R2". The return value counts links, not shapes: a region with
		/// 4 links adds one shape and 4 to the count.
		/// </summary>
		public int VesperGenLinksRegion(VesperData vData, string code, bool fromShapes)
		{
			int numLinks = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					string baseName = corridor.Name + " Lnk-";
					if (fromShapes)
					{
						baseName += "S";//From Shapes
					}
					else
					{
						baseName += "L";//From Linkage
					}
					for (int j = 0; j < corridor.BaseLines.Count; ++j)
					{
						for (int k = 0; k < corridor.BaseLines[j].Regions.Count; ++k)
						{
							IList<ExportCalculatedLink> lines = corridor.BaseLines[j].Regions[k].GetCalculatedLinks(code, fromShapes);
							if (lines.Count > 0)
							{
								VesperShape vShape = new VesperShape();
								vShape.Name = baseName + ",BL" + j + ",R" + k;
								for (int mIndex = 0; mIndex < lines.Count; ++mIndex)
								{
									VesperSpline vSpline = new VesperSpline(false);
									// Each link becomes a two-knot spline from its first two
									// calculated points only.
									vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
							   			lines[mIndex].CalculatedPoints[0].BaselineXYZ[0],
										lines[mIndex].CalculatedPoints[0].BaselineXYZ[1],
										lines[mIndex].CalculatedPoints[0].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
									vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
							   			lines[mIndex].CalculatedPoints[1].BaselineXYZ[0],
										lines[mIndex].CalculatedPoints[1].BaselineXYZ[1],
										lines[mIndex].CalculatedPoints[1].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
									vShape.Splines.Add( vSpline );
								}
								vData.Elements.Add( vShape );
								numLinks += lines.Count;
							}
						}
					}
				}
			}
			return numLinks;
		}
		/// <summary>
		/// Same as VesperGenLinksRegion, but one shape per applied assembly of each region, with
		/// ",AA" and the assembly index added to the name.
		/// </summary>
		public int VesperGenLinksAppliedAssembly (VesperData vData, string code, bool fromShapes)
		{
			int numLinks = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					string baseName = corridor.Name + " Lnk-";
					if (fromShapes)
					{
						baseName += "S";//From Shapes
					}
					else
					{
						baseName += "L";//From Linkage
					}
					for (int j = 0; j < corridor.BaseLines.Count; ++j)
					{
						for (int k = 0; k < corridor.BaseLines[j].Regions.Count; ++k)
						{
							for (int l = 0; l < corridor.BaseLines[j].Regions[k].AppliedAssemblies.AppliedAssemblies.Count; ++l)
							{
								IList<ExportCalculatedLink> lines = corridor.BaseLines[j].Regions[k].AppliedAssemblies.AppliedAssemblies[l].GetCalculatedLinks(code, fromShapes);
								if (lines.Count > 0)
								{
									VesperShape vShape = new VesperShape();
									vShape.Name = baseName + ",BL" + j + ",R" + k + ",AA" + l;
									for (int mIndex = 0; mIndex < lines.Count; ++mIndex)
									{
										VesperSpline vSpline = new VesperSpline(false);
										vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
								   			lines[mIndex].CalculatedPoints[0].BaselineXYZ[0],
											lines[mIndex].CalculatedPoints[0].BaselineXYZ[1],
											lines[mIndex].CalculatedPoints[0].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
										vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
								   			lines[mIndex].CalculatedPoints[1].BaselineXYZ[0],
											lines[mIndex].CalculatedPoints[1].BaselineXYZ[1],
											lines[mIndex].CalculatedPoints[1].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
										vShape.Splines.Add( vSpline );
									}
									vData.Elements.Add( vShape );
									numLinks += lines.Count;
								}
							}
						}
					}
				}
			}
			return numLinks;
		}
		/// <summary>
		/// Same again one level down: one shape per applied sub-assembly, named with ",AA" and
		/// ",ASA" indices, still returning the total link count.
		/// </summary>
		public int VesperGenLinksAppliedSubAssembly(VesperData vData, string code, bool fromShapes)
		{
			int numLinks = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					string baseName = corridor.Name + " Lnk-";
					if (fromShapes)
					{
						baseName += "S";//From Shapes
					}
					else
					{
						baseName += "L";//From Linkage
					}
					for (int j = 0; j < corridor.BaseLines.Count; ++j)
					{
						for (int k = 0; k < corridor.BaseLines[j].Regions.Count; ++k)
						{
							for (int l = 0; l < corridor.BaseLines[j].Regions[k].AppliedAssemblies.AppliedAssemblies.Count; ++l)
							{
								for (int m = 0; m < corridor.BaseLines[j].Regions[k].AppliedAssemblies.AppliedAssemblies[l].AppliedSubassemblies.AppliedSubAssemblies.Count; ++m)
								{
									IList<ExportCalculatedLink> lines = corridor.BaseLines[j].Regions[k].AppliedAssemblies.AppliedAssemblies[l].AppliedSubassemblies.AppliedSubAssemblies[m].GetCalculatedLinks(code, fromShapes);
									if (lines.Count > 0)
									{
										VesperShape vShape = new VesperShape();
										vShape.Name = baseName + ",BL" + j + ",R" + k + ",AA" + l + ",ASA" + m;
										for (int nIndex = 0; nIndex < lines.Count; ++nIndex)
										{
											VesperSpline vSpline = new VesperSpline(false);
											vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
									   			lines[nIndex].CalculatedPoints[0].BaselineXYZ[0],
												lines[nIndex].CalculatedPoints[0].BaselineXYZ[1],
												lines[nIndex].CalculatedPoints[0].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
											vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
									   			lines[nIndex].CalculatedPoints[1].BaselineXYZ[0],
												lines[nIndex].CalculatedPoints[1].BaselineXYZ[1],
												lines[nIndex].CalculatedPoints[1].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
											vShape.Splines.Add( vSpline );
										}
										vData.Elements.Add( vShape );
										numLinks += lines.Count;
									}
								}
							}
						}
					}
				}
			}
			return numLinks;
		}
		/// <summary>
		/// Walks each strip's stations and their sections, drops links with duplicate points, and
		/// adds a shape per section only if at least one link survives. The count covers only links
		/// that were emitted.
		/// </summary>
		public int VesperGenStripLinksAppliedSubAssemblyExcludeDuplicatePoints(VesperData vData, string code, SurfaceMaterialMatcher materialMatcher)
		{
			int numLinks = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					if (corridor.Strips.Count == 0)
					{
						// Here code serves both as the code handed to GenerateStrips and as the
						// link filter below, while the feature-line and mesh methods pass topCode
						// to GenerateStrips.
						corridor.GenerateStrips(code, materialMatcher);
					}
					for (int j = 0; j < corridor.Strips.Count; ++j)
					{
						for (int k = 0; k < corridor.Strips[j].Stations.Count; ++k)
						{
							for (int l = 0; l < corridor.Strips[j].Stations[k].Sections.Count; ++l)
							{
								IList<ExportCalculatedLink> lines = corridor.Strips[j].Stations[k].Sections[l].GetCalculatedLinks(code);
								if (lines.Count > 0)
								{
									VesperShape vShape = new VesperShape();
									vShape.Name = corridor.Name + ",ST" + j + ",S" + k + ",ASA" + l;
									bool weHaveSplines = false;
									for (int mIndex = 0; mIndex < lines.Count; ++mIndex)
									{
										if (!lines[mIndex].HasDuplicatePoints)
										{
											VesperSpline vSpline = new VesperSpline(false);
											vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
									   			lines[mIndex].CalculatedPoints[0].BaselineXYZ[0],
												lines[mIndex].CalculatedPoints[0].BaselineXYZ[1],
												lines[mIndex].CalculatedPoints[0].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
											vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
									   			lines[mIndex].CalculatedPoints[1].BaselineXYZ[0],
												lines[mIndex].CalculatedPoints[1].BaselineXYZ[1],
												lines[mIndex].CalculatedPoints[1].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
											vShape.Splines.Add( vSpline );
											weHaveSplines = true;
											++numLinks;
										}
									}
									if (weHaveSplines)
									{
										vData.Elements.Add( vShape );
									}
								}
							}
						}
					}
				}
			}
			return numLinks;
		}
		/// <summary>
		/// Like the previous method, but each surviving link gets its own shape, named with strip,
		/// station, section and link index followed by all of the link's corridor codes, e.g.
		/// "Road,ST0,S2,ASA1,LNK,3,c1,c2".
		/// </summary>
		public int VesperGenStripLinksAppliedSubAssemblyIndividualExcludeDuplicatePoints(VesperData vData, string code, SurfaceMaterialMatcher materialMatcher)
		{
			int numLinks = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					if (corridor.Strips.Count == 0)
					{
						corridor.GenerateStrips(code, materialMatcher);
					}
					for (int j = 0; j < corridor.Strips.Count; ++j)
					{
						for (int k = 0; k < corridor.Strips[j].Stations.Count; ++k)
						{
							for (int l = 0; l < corridor.Strips[j].Stations[k].Sections.Count; ++l)
							{
								IList<ExportCalculatedLink> lines = corridor.Strips[j].Stations[k].Sections[l].GetCalculatedLinks(code);
								if (lines.Count > 0)
								{
									for (int mIndex = 0; mIndex < lines.Count; ++mIndex)
									{
										if (!lines[mIndex].HasDuplicatePoints)
										{
											VesperShape vShape = new VesperShape();
											vShape.Name = corridor.Name + ",ST" + j + ",S" + k + ",ASA" + l + ",LNK," + mIndex;
											for (int nIndex = 0; nIndex < lines[mIndex].CorridorCodes.Count; ++nIndex)
											{
												vShape.Name += ("," + lines[mIndex].CorridorCodes[nIndex]);
											}
											VesperSpline vSpline = new VesperSpline(false);
											vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
									   			lines[mIndex].CalculatedPoints[0].BaselineXYZ[0],
												lines[mIndex].CalculatedPoints[0].BaselineXYZ[1],
												lines[mIndex].CalculatedPoints[0].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
											vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
									   			lines[mIndex].CalculatedPoints[1].BaselineXYZ[0],
												lines[mIndex].CalculatedPoints[1].BaselineXYZ[1],
												lines[mIndex].CalculatedPoints[1].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
											vShape.Splines.Add( vSpline );
											vData.Elements.Add( vShape );
											++numLinks;
										}
									}
								}
							}
						}
					}
				}
			}
			return numLinks;
		}
		/// <summary>
		/// Reports links in strip sections that lack a neighbour in the strip, one two-knot shape
		/// per link, with a prefix naming which side is missing. Here code is used only for
		/// GenerateStrips; every entry of the section's CalculatedLinks is checked.
		/// </summary>
		public int VesperGenUnconnectedLinksInCorridorMeshes(VesperData vData, string code, SurfaceMaterialMatcher materialMatcher)
		{
			int numLinks = 0;
			for (int i = 0; i < elements.Count; ++i)
			{
				if (elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = elements[i] as ExportCorridor;
					if (corridor.Strips.Count == 0)
					{
						corridor.GenerateStrips(code, materialMatcher);
					}
					for (int j = 0; j < corridor.Strips.Count; ++j)
					{
						ExportCorridorStrip eStrip = corridor.Strips[j];
						for (int k = 0; k < eStrip.Stations.Count; ++k)
						{
							for (int l = 0; l < eStrip.Stations[k].Sections.Count; ++l)
							{
								ExportAppliedSubAssembly section = eStrip.Stations[k].Sections[l];
								for (int m = 0; m < section.CalculatedLinks.Count; ++m)
								{
									ExportCalculatedLink link = section.CalculatedLinks[m];
									bool weHaveUnconnectedLink = false;
									string linkPrefix = string.Empty;
									// Links flagged NoFace are never reported, whatever their
									// neighbours.
									if (!(link.NoFace))
									{
										// The checks run in sequence, so the last matching one
										// sets the prefix: only next missing gives "UNCN -N ",
										// only previous missing gives "UNCN P- ", and both missing
										// gives "UNCN NP ".
										if (link.NextLinkInStrip == null)
										{
											weHaveUnconnectedLink = true;
											linkPrefix = "UNCN -N ";
										}
										if (link.PreviousLinkInStrip == null)
										{
											weHaveUnconnectedLink = true;
											linkPrefix = "UNCN P- ";
										}
										if ((link.NextLinkInStrip == null) && (link.PreviousLinkInStrip == null) )
										{
											weHaveUnconnectedLink = true;
											linkPrefix = "UNCN NP ";
										}
									}

									if (weHaveUnconnectedLink)
									{
										VesperShape vShape = new VesperShape();
										// The prefix leads the name, so unconnected links sort
										// together by which neighbour is missing.
										vShape.Name = linkPrefix + corridor.Name + ",ST" + j + ",S" + k + ",ASA" + l + ",LNK," + m;
										for (int nIndex = 0; nIndex < link.CorridorCodes.Count; ++nIndex)
										{
											vShape.Name += ("," + link.CorridorCodes[nIndex]);
										}
										VesperSpline vSpline = new VesperSpline(false);
										vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
								   			link.CalculatedPoints[0].BaselineXYZ[0],
											link.CalculatedPoints[0].BaselineXYZ[1],
											link.CalculatedPoints[0].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
										vSpline.Knots.Add(new VesperSplineKnot(new GeoVector3D(
								   			link.CalculatedPoints[1].BaselineXYZ[0],
											link.CalculatedPoints[1].BaselineXYZ[1],
											link.CalculatedPoints[1].BaselineXYZ[2]), this.UserOptions.SceneShiftX, this.UserOptions.SceneShiftY));
										vShape.Splines.Add( vSpline );
										vData.Elements.Add( vShape );
										++numLinks;
									}
								}
							}
						}
					}
				}
			}
			return numLinks;
		}
	}
}
