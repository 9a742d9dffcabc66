namespace ObreRel.Civil3D.Export
{
  /// <summary>
  /// Convenience class to hold the link at the index of the sequence in the merged generated link list.
  /// </summary>
  public class RawSequenceCalculatedLink
  {
    /// <summary>
    /// The generated link, it has all the point data
    /// </summary>
    public ExportCalculatedLink Link { get; private set; }
    /// <summary>
    /// The IMatchPoint that we use to sort in this link.  Sorting when we match feature lines
    /// uses the end point of this link to sort.
    /// </summary>
    public ExportCalculatedPoint Point { get; private set; }
    /// <summary>
    /// The index into the point list that the end point of this link resides
    /// </summary>
    public int PointIndex
    {
      get { return pointIndex; }
    }
    /// <summary>
    /// Distance in horizontal dir from the sub-assembly origin that this link is from the sub-assembly origin.  We use this to sort
    /// the lateral order of links/points that share a lateral index when the subassembly origin lies outside of the profiled
    /// area.  We sort the links from the subassembly origin in the direction of lateral index.  The closest lateral index lowest
    /// distance links, then the next lowest distance, etc.
    /// </summary>
    public double DistanceFromSubAssemblyOrigin { get; set; }
    /// <summary>
    /// Stays -1 unless a constructor sets it; both constructors do, so -1 shows up only if a new
    /// constructor leaves it unset.
    /// </summary>
    readonly int pointIndex = -1;
    /// <summary>
    /// Constructor that takes all the objects and properties of this class to describe
    /// part of the corridor section in the correct sequential order.
    /// </summary>
    /// <param name="link">The merged link</param>
    /// <param name="point">The point</param>
    /// <param name="index">The index into the point list that the end point of the link resides</param>
    public RawSequenceCalculatedLink(ExportCalculatedLink link, ExportCalculatedPoint point, int index)
    {
      Link = link;
      Point = point;
      pointIndex = index;
    }
    /// <summary>
    /// Constructor that takes all the objects and properties of this class to describe
    /// part of the corridor section in the correct sequential order.
    /// </summary>
    /// <param name="link">The merged link</param>
    /// <param name="point">The point</param>
    /// <param name="index">The index into the point list that the end point of the link resides</param>
    /// <param name="distanceFromSubAssemblyOrigin">Horizontal distance from the subassembly's origin</param>
    public RawSequenceCalculatedLink(ExportCalculatedLink link, ExportCalculatedPoint point, int index,
      double distanceFromSubAssemblyOrigin)
    {
      Link = link;
      Point = point;
      pointIndex = index;
      DistanceFromSubAssemblyOrigin = distanceFromSubAssemblyOrigin;
    }
  }
}
