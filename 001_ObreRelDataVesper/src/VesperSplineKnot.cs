using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper
{
	/// <summary>
	/// Represents a spline knot with its knot type, line type and points.
	/// </summary>
	/// <remarks>
	/// Note that these items are not VESPER elements and only exist inside 
	/// of other elements.
	/// </remarks>
	/// <remarks>
	/// VESPER version 2.00.
	/// </remarks>
	public class VesperSplineKnot
	{
		/// <summary>
		/// Always three points; the constructors shown fill only the first one.
		/// </summary>
		private GeoVector3D[] _points = new GeoVector3D[3];

		/// <summary>
		/// Gets and sets the knot type.
		/// </summary>
		public int KnotType { get; set; }

		/// <summary>
		/// Gets and sets the line type.
		/// </summary>
		public int LineType { get; set; }

		/// <summary>
		/// Gets and sets the points of this knot.
		/// </summary>
		public GeoVector3D[] Points { get { return _points; } set { _points = value; } }

		/// <summary>
		/// Default constructor.
		/// </summary>
		public VesperSplineKnot() { }

		/// <summary>
		/// Point constructor.
		/// </summary>
		/// <param name="point"></param>
		public VesperSplineKnot(GeoVector3D point) { _points[0].X = point.X; _points[0].Y = point.Y; _points[0].Z = point.Z; }

		/// <summary>
		/// Knot type and line type constructor.
		/// </summary>
		/// <param name="knotType"></param>
		/// <param name="lineType"></param>
		public VesperSplineKnot(int knotType, int lineType) { KnotType = knotType; LineType = lineType; }

		/// <summary>
		/// Point with shift constructor.
		/// </summary>
		/// <param name="point"></param>
		/// <param name="xShift"></param>
		/// <param name="yShift"></param>
		public VesperSplineKnot(GeoVector3D point, double xShift, double yShift) { _points[0].X = point.X + xShift; _points[0].Y = point.Y + yShift; _points[0].Z = point.Z; }
	}
}
