using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using ObreRel.Core.Geo;

namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// One cross-section link between two calculated points. Most members assume exactly two
    /// points, index 0 as the start and index 1 as the end, and throw if fewer are present.
    /// </summary>
    public class ExportCalculatedLink : ExportElement
    {
        public override ExportElementType ElementType { get { return ExportElementType.C3DCalculatedLink; } }

        public List<ExportCalculatedPoint> CalculatedPoints { get { return calculatedPoints; } }
        public List<string> CorridorCodes { get { return corridorCodes; } }
        public string DrawOverride { get; set; }
        public double UTile { get { return uTile; } set { uTile = value; } }
        public double VTile { get { return vTile; } set { vTile = value; } }
        public int MaterialId { get; set; }
        public bool HasMappingMatch { get; set; }
        public bool HasInheritedMappingMatch { get; set; }
        public bool NoFace { get; set; }
        public bool Skip { get; set; }

        /// <summary>
        /// The remaining references and flags down to Slope are runtime state only. Write and Read
        /// never touch them, so a reloaded link has them at their defaults.
        /// </summary>
        public ExportAppliedSubAssembly SubAssemblyBelongedTo { get; set; } // Temporary variable, not written/read from file
        public int OriginalIndex { get; set; }
        public ExportCalculatedLink NextLinkInSequence { get; set; }
        public ExportCalculatedLink PreviousLinkInSequence { get; set; }
        public ExportCalculatedLink NextLinkInStrip { get; set; }
        public ExportCalculatedLink PreviousLinkInStrip { get; set; }
        /// <summary>
        /// Exact double equality on all three baseline coordinates. Points that differ only by
        /// rounding count as distinct, and only points 0 and 1 are compared.
        /// </summary>
        public bool HasDuplicatePoints { get { if (calculatedPoints[0].BaselineXYZ[0] != calculatedPoints[1].BaselineXYZ[0]) { return false; } if (calculatedPoints[0].BaselineXYZ[1] != calculatedPoints[1].BaselineXYZ[1]) { return false; } if (calculatedPoints[0].BaselineXYZ[2] != calculatedPoints[1].BaselineXYZ[2]) { return false; } return true; } } // Two calculated points have the same coordinates, as long as the calculatedPoints collection only contains two points

        /// <summary>
        /// The offset is component 1 of station/offset/elevation. A smaller end offset means the
        /// link runs left, and equal offsets count as not left.
        /// </summary>
        public bool GoesLeft { get { if (calculatedPoints[1].StationOffsetElevationToBaseline[1] == calculatedPoints[0].StationOffsetElevationToBaseline[1]) { return false; } else if (calculatedPoints[1].StationOffsetElevationToBaseline[1] < calculatedPoints[0].StationOffsetElevationToBaseline[1]) { return true; } return false; } }

        public bool HasGeneratedFace { get; set; }

        public bool HasBranches { get; set; }

        public bool IsOvershadowed { get; set; }

        public double Slope { get; set; }

        #region Instance Methods

        /// <summary>
        /// Returns the start and end UV of the link. U runs from 0 to a value derived from the link
        /// length, and V is the same for both ends, taken from how far the link's station lies
        /// along the corridor.
        /// </summary>
        public GeoVector2D[] GetMappingCoordinates(double startStation, double corridorLength)
        {
            // U tile is relative to its length ; The length will always be the difference between the X coordinates
            // V tile is relative to the corridor length (user-defined, negative values mean reverse tiling)

            GeoVector2D[] coordinates = new GeoVector2D[2];

            #region UV

            // Negative values mean reverse tiling

            #region U

            // U tiling; X component in UV vectors

            // The smaller the U result, the larger the tile per meter (typically you want to stretch your tile)
            // The larger the U result, the smaller the tile per meter (typically you want to compress your tile)

            coordinates[0].X = 0;

            // A negative uTile is used directly as an absolute repeat count, independent of
            // length. For example, -3 gives U = 3.
            if (uTile < 0)
            {
                // A positive uTile is metres per tile. For example, a 10 m link with uTile 2 gives
                // U = 5. A uTile of zero divides by zero and gives infinity or NaN.
                coordinates[1].X = Math.Abs(uTile);
            }
            else
            {
                // 1 / uTile will give us tile multiplier (hence reversed notation) ; For this particular case we need to divide instead, pretty self explanatory though if you just picture u tiling like 1m = 1 tile and so forth
                coordinates[1].X = GetLength() / uTile;
            }

            #endregion // U

            #region V

            // V tiling; Y component in UV vectors

            double baselineStation = calculatedPoints[0].StationOffsetElevationToBaseline[0];
            // This assumes the first point's station is at or after startStation, so V starts at 0
            // at the corridor start.
            double interval = baselineStation - startStation;

            // The smaller the V result, the larger the tile per meter (typically you want to stretch your tile)
            // The larger the V result, the smaller the tile per meter (typically you want to compress your tile)

            if (vTile < 0)
            {
                // With a negative vTile, V over the whole corridor equals |vTile|. For example, 50
                // m into a 200 m corridor with vTile -4 gives 0.25 × 4 = 1.
                coordinates[0].Y = (interval / corridorLength) * Math.Abs(vTile);
            }
            else
            {
                // This simplifies to interval / vTile. For example, 50 m with vTile 10 gives V =
                // 5. A corridorLength of zero yields NaN.
                coordinates[0].Y = (interval / corridorLength) * (corridorLength / vTile);
            }

            // Both ends share one station, so V is constant across the link and the texture varies
            // only in U along it.
            coordinates[1].Y = coordinates[0].Y;

            #endregion // V

            #endregion // UV

            return coordinates;
        }

        /// <summary>
        /// The subassembly's material is used only when this link has no match and its subassembly
        /// does. SubAssemblyBelongedTo must be set, or this throws.
        /// </summary>
        public int GetAppliedMaterialId()
        {
            // Workaround for SubAssemblies which contain points on the extents of a region, not being inside
            // where the mapping criteria wants them to be

            if (!HasMappingMatch && SubAssemblyBelongedTo.HasMappingMatch)
            {
                return SubAssemblyBelongedTo.MaterialId;
            }

            return MaterialId;
        }

        public bool HasCorridorCode(string code)
        {
            for (int i = 0; i < corridorCodes.Count; i++)
            {
                // The match ignores case under the invariant culture, so "Top" and "TOP" are the
                // same code.
                if (String.Compare(code, corridorCodes[i], true, CultureInfo.InvariantCulture) == 0)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Every copy of the code is removed, case-insensitively. The order of the remaining codes
        /// is kept.
        /// </summary>
        public IList<string> GetCorridorCodesExcluding(string code)
        {
            List<string> codes = new List<String>(corridorCodes.Count);

            for (int i = 0; i < corridorCodes.Count; i++)
            {
                if (String.Compare(code, corridorCodes[i], true, CultureInfo.InvariantCulture) != 0)
                {
                    codes.Add(corridorCodes[i]);
                }
            }

            return codes;
        }

        /// <summary>
        /// Lower-cased and comma-joined, with no trailing comma. No codes gives an empty string.
        /// </summary>
        public string GetCodesAsDelimitedString()
        {
            string codes = String.Empty;

            for (int i = 0; i < corridorCodes.Count; i++)
            {
                if (i != 0)
                { codes += ","; }

                codes += corridorCodes[i].ToLowerInvariant();
            }
            return codes;
        }

        /// <summary>
        /// Upper-cased copies are built on first use and rebuilt whenever the number of codes
        /// differs from the cached number.
        /// </summary>
        private List<string> corridorCodesCache;
        /// <summary>
        /// Set equality, ignoring case and order, with counts compared first. Duplicates are not
        /// counted, so {A,A} matches {A,B} when A appears in codes twice.
        /// </summary>
        public bool HasIdenticalCorridorCodes(IList<string> codes)
        {
            if (corridorCodes.Count != codes.Count)
            { return false; }

            if (this.corridorCodesCache == null || this.corridorCodesCache.Count != corridorCodes.Count)
            {
                this.corridorCodesCache = new List<string>(corridorCodes.Count);

                for (int i = 0; i < corridorCodes.Count; i++)
                {
                    corridorCodesCache.Add(corridorCodes[i].ToUpperInvariant());
                }
            }

            for (int i = 0; i < codes.Count; i++)
            {
                if (!corridorCodesCache.Contains(codes[i].ToUpperInvariant()))
                { return false; }
            }

            return true;
        }

        /// <summary>
        /// Rise is taken over the absolute offset change. The sign therefore follows elevation from
        /// point 0 to point 1, whatever direction the link runs. The result is also stored in
        /// Slope.
        /// </summary>
        public double CalculateSlope()
        {
            // "The slope, or rise over run, can be determined by dividing the change in height – called the rise – between the two points by the horizontal distance – called the run – between the two points."

            double leftStationOffsetElv = calculatedPoints[0].StationOffsetElevationToBaseline[2];
            double rightStationOffsetElv = calculatedPoints[1].StationOffsetElevationToBaseline[2];

            double leftStationOffset = calculatedPoints[0].StationOffsetElevationToBaseline[1];
            double rightStationOffset = calculatedPoints[1].StationOffsetElevationToBaseline[1];

            double run = Math.Abs(rightStationOffset - leftStationOffset); // Cannot be negative
            double rise = rightStationOffsetElv - leftStationOffsetElv;

            // With zero run the slope is undefined. Returning the raw rise avoids dividing by
            // zero, but the value is then not a ratio.
            if (run == 0)
            {
                // Actually vertical, ie infinity. Just return rise over 1
                Slope = rise;
            }
            else
            {
                Slope = rise / run;
            }

            return Slope;
        }

        /// <summary>
        /// The 3D straight-line distance between the two baseline XYZ points. It is 0 for duplicate
        /// points.
        /// </summary>
        public double GetLength()
        {
            GeoVector3D deltaVector = new GeoVector3D(
                calculatedPoints[1].BaselineXYZ[0] - calculatedPoints[0].BaselineXYZ[0],
                calculatedPoints[1].BaselineXYZ[1] - calculatedPoints[0].BaselineXYZ[1],
                calculatedPoints[1].BaselineXYZ[2] - calculatedPoints[0].BaselineXYZ[2]);

            return deltaVector.Length();
        }

        #endregion // Instance Methods

        #region Override Methods

        /// <summary>
        /// The field order here is the file format. Read must consume the same sequence, so any
        /// change must be made in both.
        /// </summary>
        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString()); // From the actual ElementType property, not ExportElement, so it'll always reflect the correct element type

            WriteElementData(bw);

            WriteBinString(bw, DrawOverride);
            bw.Write(uTile);
            bw.Write(vTile);
            bw.Write(MaterialId);
            // HasInheritedMappingMatch, NoFace, Skip and the links are not written. They are lost
            // on a round trip.
            bw.Write(HasMappingMatch);

            bw.Write(corridorCodes.Count);
            for (int i = 0; i < corridorCodes.Count; i++)
            {
                WriteBinString(bw, corridorCodes[i]);
            }

            bw.Write(calculatedPoints.Count);
            for (int i = 0; i < calculatedPoints.Count; i++)
            {
                calculatedPoints[i].Write(bw);
            }
        }

        /// <summary>
        /// The type string is still read and discarded, to keep the stream aligned with Write.
        /// </summary>
        public override void Read(BinaryReader br)
        {
            // The stored element type is not needed, it is always a calculated link

            string dummy = ReadBinString(br);

            ReadElementData(br);

            DrawOverride = ReadBinString(br);
            uTile = br.ReadDouble();
            vTile = br.ReadDouble();
            MaterialId = br.ReadInt32();
            // Codes and points are appended to the existing lists. Calling Read twice on one
            // instance accumulates entries.
            HasMappingMatch = br.ReadBoolean();

            int len = br.ReadInt32();
            for (int i = 0; i < len; i++)
            {
                corridorCodes.Add(ReadBinString(br));
            }

            len = br.ReadInt32();
            for (int i = 0; i < len; i++)
            {
                ExportCalculatedPoint calculatedPoint = new ExportCalculatedPoint();
                calculatedPoint.Read(br);
                calculatedPoints.Add(calculatedPoint);
            }
        }

        /// <summary>
        /// This calls CalculateSlope, which overwrites Slope as a side effect of building the debug
        /// text.
        /// </summary>
        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append(base.AsString());

            if (this.SubAssemblyBelongedTo == null)
            {
                sb.Append("SubAssemblyBelongedTo   : (present in IAecc but not in Export -yet-)\n");
            }
            else
            {
                sb.Append("SubAssemblyBelongedTo   : (present in IAecc and in Export -as reference-)\n");
            }

            sb.AppendFormat("Goes Left               : {0}\n", this.GoesLeft);
            sb.AppendFormat("Original Index          : {0}\n", this.OriginalIndex);
            sb.AppendFormat("Calculated Points Count : {0}\n", calculatedPoints.Count);
            
            sb.AppendFormat("Corridor Codes Count    : {0}\n", corridorCodes.Count);

            sb.AppendFormat("Draw Override           : {0}\n", this.DrawOverride);
            sb.AppendFormat("U Tile                  : {0}\n", this.uTile);
            sb.AppendFormat("V Tile                  : {0}\n", this.vTile);
            sb.AppendFormat("Material ID             : {0}\n", this.MaterialId);
            
            sb.AppendFormat("Has Mapping Match       : {0}\n", this.HasMappingMatch);
            sb.AppendFormat("Has Inherited Match     : {0} (UVID workaround flag)\n", this.HasInheritedMappingMatch);
            sb.AppendFormat("No Face                 : {0}\n", this.NoFace);
            sb.AppendFormat("Has Branches            : {0}\n", this.HasBranches);
            sb.AppendFormat("Is Overshadowed         : {0}\n", this.IsOvershadowed);
            sb.AppendFormat("Slope                   : {0} (if applicable)\n", this.CalculateSlope());
            sb.AppendFormat("Link Length             : {0}\n\n", this.GetLength());

            if (this.NextLinkInStrip != null)
            {
                sb.AppendFormat("Next Link In Strip      : {0} (orig. index)\n", this.NextLinkInStrip.OriginalIndex);
            }
            else
            {
                sb.Append("Next Link In Strip      : none\n");
            }

            if (this.PreviousLinkInStrip != null)
            {
                sb.AppendFormat("Previous Link In Strip  : {0} (orig. index)\n", this.PreviousLinkInStrip.OriginalIndex);
            }
            else
            {
                sb.Append("Previous Link In Strip  : none\n");
            }

            sb.AppendFormat("Has Generated Face      : {0}\n", this.HasGeneratedFace);

            // UV is printed only when both the subassembly and its baseline are set, because
            // GetMappingCoordinates needs the baseline's start and length.
            if (this.SubAssemblyBelongedTo != null && this.SubAssemblyBelongedTo.BaselineHookedTo != null)
            {
                GeoVector2D[] UVCoords = GetMappingCoordinates(this.SubAssemblyBelongedTo.BaselineHookedTo.StartStation, this.SubAssemblyBelongedTo.BaselineHookedTo.GetAccurateLength());
                sb.AppendFormat("UV Coords (using local) : ({0}, {1}) - ({2}, {3})\n", UVCoords[0].X, UVCoords[0].Y, UVCoords[1].X, UVCoords[1].Y);
            }

            sb.Append("\n--- Corridor Codes ---\n");
            int i;
            for (i = 0; i < corridorCodes.Count; i++)
            {
                sb.AppendFormat("[{0}] : {1}\n", i, corridorCodes[i]);
            }

            // With fewer than two points, HasDuplicatePoints throws, as do GoesLeft and the slope
            // and length lines above.
            if (HasDuplicatePoints)
            {
                sb.AppendFormat("\n--- Calculated Points [!!! *** DUPLICATE POINTS *** !!!] ---\n");
            }
            else
            {
                sb.AppendFormat("\n--- Calculated Points ---\n");
            }

            int j;
            for (j = 0; j < calculatedPoints.Count; j++)
            {
                sb.AppendFormat("[{0}]\n", j);
                sb.Append(calculatedPoints[j].AsString());
            }

            return sb.ToString();
        }

        #endregion // Override Methods

        #region Instance Variables

        private List<ExportCalculatedPoint> calculatedPoints = new List<ExportCalculatedPoint>();
        private List<string> corridorCodes = new List<string>();

        private double uTile = 1.0;
        private double vTile = 1.0;

        #endregion // Instance Variables
    }
}
