using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

namespace ObreRel.Civil3D.Export
{
  /// <summary>
  /// Class to describe a feature line ParcelPoint as read from a corridor
  /// A feature line is created by the AutoCAD FEATURELINE command and placed in the corridor.
  /// </summary>
  public class RawFeatureLine
  {
    /// <summary>
    /// Convenience boolean set when this feature line is from the left side of the
    /// subassembly the feature line is being stored on.
    /// </summary>
    public bool IsLeft { get; set; }
    /// <summary>
    /// The PointCode of this feature line.  A point code is an arbitray string that identifies the
    /// feature line.  Overloads will match point codes.  The same or similar point codes can be used on
    /// any feature line you want to match in overloads.
    /// </summary>
    public string PointCode { get; set; }
    /// <summary>
    /// The feature line's unique name, because while there can be feature lines that share point codes in a
    /// corridor, the feature line's unique name is unique to the corridor.
    /// </summary>
    public string UniqueName { get; set; }
    /// <summary>
    /// The subassembly bare class name.  This is a string name given to the subassembly via its properties and it can
    /// be anything.  When a macro has more than one overload, the macro overload can specify a bare name and only those
    /// subassemblies with the same bare class name will be included in the extraction.  But the bare class name is also
    /// a name of a subassembly that applies to the entire macro.
    /// </summary>
    public string BareClassName { get; set; }
    /// <summary>
    /// 0 based index for where in the corridor, according to station index, this station is.  So the 10th station were we 
    /// recorded this feature line, as a for instance example, this value would be 9, because the station list is a 0 based list.
    /// </summary>
    public int SectionIndex { get; set; }
    /// <summary>
    /// 0 based index applied to the feature line's parcelPoints (vertices).  The index tells which ordinal sequence this feature
    /// line (in the station) lies within the hierarchy of subassemblies.  Some subassemblies contribute more than one feature
    /// line, some don't contribute any feature lines, and so this index helps keep the order of feature lines correct.
    /// </summary>
    public int PointIndex { get; set; }
    /// <summary>
    /// Convenience boolean set to indicate that this feature line is connected to the next feature line in the lateral ordinal sequence
    /// in the section.  This means there is no gap, there are no extra parcelPoints (vertices) that may be between these two feature lines.
    /// If a corridor parameter's SpecialCaptureCase override is on, this boolean would be set without any gaps among feature lines.
    /// </summary>
    public bool IsConnectedToNext { get; set; }
    /// <summary>
    /// Convenience boolean set to indicate that this feature line is connected to the previous feature line in the lateral ordinal sequence
    /// in the section.  This means there is no gap, there are no extra parcelPoints (vertices) that may be between these two feature lines.
    /// If a corridor parameter's SpecialCaptureCase override is on, this boolean would be set without any gaps among feature lines.
    /// </summary>
    public bool IsConnectedToPrevious { get; set; }
    /// <summary>
    /// Lateral index applied to the feature line.  This comes from the ExportCalculatedLink, point (vertices) data itself, the same list that this
    /// object has in the points list.  When the code finds a match between code and name, the first point in the feature line's points list is given a 
    /// reference back to the original MergedExportCalculatedPoint, the point this object was populated with.  It is the merged point that has the
    /// LateralIndex property coming from the calculated link's data.  This feature line's Points[0].LateralIndex contains the same value.
    /// </summary>
    public int LateralIndex
    {
      get { return lateralIndex; }
      set { lateralIndex = value; }
    }
    /// <summary>
    /// -1 marks a lateral index that has not been assigned yet; valid indices start at 0.
    /// </summary>
    private int lateralIndex = -1;
    /// <summary>
    /// The list is created once and exposed through Points, so callers change it in place and
    /// cannot replace it.
    /// </summary>
    private readonly List<RawFeatureLinePoint> points = new List<RawFeatureLinePoint>();
    /// <summary>
    /// This reference is only used when feature lines that have the same point code and unique name are crossed with each other, which also means
    /// a section with more than one point elevation.
    /// This is a unique case.  The corridor is not region aware, and the feature lines that may profile that region are not region aware, so
    /// while a feature line may be written into station without a gap between riser and tread, the feature line profiling it may be composed
    /// of two feature line objects, one profiling the tread, and a duplicate with the same point code and unique name object profiling the
    /// riser.  In this case this data holds the duplicate feature line that would get into this section.  It just provides a point
    /// of reference between the original and the duplicate.
    /// </summary>
    public RawFeatureLine DuplicateReference { get; set; }
    /// <summary>
    /// Convenience boolean to indicate that this is a duplicate feature line that can be deleted because the sequence of parcel points is already 
    /// in the feature line that is being kept.  Rarely used in the new merge case.  In that case the lowest lateral index among the feature line points
    /// is used so these points can be placed first in the sequence.
    /// </summary>
    public bool IsDuplicateBecauseOfMerge { get; set; }
    /// <summary>
    /// This data reference back up to the merged calculated link, so we can look it up later if we need it.  It could possibly be the original
    /// too.
    /// </summary>
    public ExportCalculatedLink CalculatedLinkBelongedTo { get; set; }
    /// <summary>
    /// The points in the feature line that are gaps, which for now means
    /// that the parcel point code is "_gap_"
    /// </summary>
    public int TotalGaps
    {
      // The count is recomputed on every read by scanning all points, so a loop that calls it
      // costs O(n) each time.
      get
      {
        int numGaps = 0;
        for (int i = 0; i < points.Count; i++)
        {
          if (points[i].IsGap) numGaps++;
        }
        return numGaps;
      }
    }
    /// <summary>
    /// The RawFeatureLinePoints from the feature line ordered lateral, mixed in with gaps, if they exist,
    /// within the feature line sequence
    /// </summary>
    public IList<RawFeatureLinePoint> Points
    {
      // Points returns the live list, so adding to it changes this feature line and TotalGaps
      // straight away.
      get { return points; }
    }
    /// <summary>
    /// Public constructor
    /// </summary>
    public RawFeatureLine()
    {
    }
    /// <summary>
    /// Primary constructor to create a generic feature line, which contains a collection of
    /// RawFeatureLinePoints
    /// </summary>
    /// <param name="pointCode">Point Code</param>
    /// <param name="uniqueName">Unique name in the corodor</param>
    /// <param name="sectionIndex">Section index in the corridor</param>
    /// <param name="pointIndex">Point index in the section, a feature line can have multiple
    /// points</param>
    /// <param name="isLeft">Whether the feature line is on the left side</param>
    /// <param name="bareClassName">Bare class name for the macro/subassembly</param>
    /// <param name="linkBelongedTo">The original calculated link this was extracted from</param>
    public RawFeatureLine(string pointCode, string uniqueName, int sectionIndex, int pointIndex, bool isLeft,
      string bareClassName, ExportCalculatedLink linkBelongedTo)
    {
      PointCode = pointCode;
      UniqueName = uniqueName;
      SectionIndex = sectionIndex;
      PointIndex = pointIndex;
      IsLeft = isLeft;
      BareClassName = bareClassName;
      CalculatedLinkBelongedTo = linkBelongedTo;
    }
  }
}
