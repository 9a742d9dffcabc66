/*
 * A plain container for the properties of a pipe network structure: part identity and description,
 * network, size and dimension values, elevations and position. It has no serialization, validation
 * or derived values, so nothing keeps the values consistent with each other. For example,
 * RimToSumpHeight is not computed from RimElevation and SumpElevation.
 */
using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper {
	public class VesperCivil3DPipeStructure {
		public int BoundingShape {
			get;
			set;
		}

		public string Cover {
			get;
			set;
		}

		public string Frame {
			get;
			set;
		}

		public string Grate {
			get;
			set;
		}

		/// <summary>
		/// ConnectedPartCount and ConnectedPipesCount are set independently and are not tied to any
		/// list here.
		/// </summary>
		public int ConnectedPartCount {
			get;
			set;
		}

		public int ConnectedPipesCount {
			get;
			set;
		}

		public string NetworkId {
			get;
			set;
		}

		public string NetworkName {
			get;
			set;
		}

		public string Name {
			get;
			set;
		}

		public string DisplayName {
			get;
			set;
		}

		public string Material {
			get;
			set;
		}

		public string PartDefId {
			get;
			set;
		}

		public string PartDescription {
			get;
			set;
		}

		public string PartSizeName {
			get;
			set;
		}

		public string PartSubType {
			get;
			set;
		}

		public int PartType {
			get;
			set;
		}

		public double Rotation {
			get;
			set;
		}

		public double Height {
			get;
			set;
		}

		public double FrameHeight {
			get;
			set;
		}

		public double FrameDiameter {
			get;
			set;
		}

		public double WallThickness {
			get;
			set;
		}

		public double FloorThickness {
			get;
			set;
		}

		public double ConeHeight {
			get;
			set;
		}

		public double RimElevation {
			get;
			set;
		}

		public double RimToSumpHeight {
			get;
			set;
		}

		public double SumpDepth {
			get;
			set;
		}

		public double SumpElevation {
			get;
			set;
		}

		public double BarrelPipeClearance {
			get;
			set;
		}

		public double DiameterOrWidth {
			get;
			set;
		}

		public double InnerDiameterOrWidth {
			get;
			set;
		}

		public GeoVector3D Position {
			get;
			set;
		}

		public double Length {
			get;
			set;
		}

		public double InnerLength {
			get;
			set;
		}

		/// <summary>
		/// Sets nothing, so strings start as null and numbers as zero until the caller assigns
		/// them.
		/// </summary>
		public VesperCivil3DPipeStructure() {
		}
	}
}
