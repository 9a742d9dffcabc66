using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace ObreRel.Civil3D.Export
{
  /// <summary>
  /// A corridor section, as in a station in a corridor.  It contains a list of corridor sections.
  /// </summary>
  public class ExportCorridorStation : ExportElement
  {
    /// <summary>
    /// Gets the type of the element.
    /// </summary>
    /// <value>
    /// The type of the element.
    /// </value>
    public override ExportElementType ElementType
    {
      get { return ExportElementType.CorridorStation; }
    }
    /// <summary>
    /// The actual station
    /// </summary>
    public double Station { get; set; }
    /// <summary>
    /// A list of applied sub-assemblies, where corridor section filled with face links (triangles).
    /// </summary>
    public List<ExportAppliedSubAssembly> Sections
    {
      get { return sections; }
    }
    readonly List<ExportAppliedSubAssembly> sections = new List<ExportAppliedSubAssembly>();
    /// <summary>
    /// Default constructor
    /// </summary>
    public ExportCorridorStation()
    {
    }
    /// <summary>
    /// Contstructor with a station specified
    /// </summary>
    /// <param name="station">Actual station</param>
    public ExportCorridorStation(double station)
    {
      Station = station;
    }
    /// <summary>
    /// Writes a the whole ExportCorridorSection object
    /// </summary>
    /// <param name="bw">The binary writer</param>
    public override void Write(BinaryWriter bw)
    {
      // The type name is written ahead of the element data so a reader can decide which class to
      // build before it calls Read.
      ExportElement.WriteBinString(bw, ElementType.ToString());
      WriteElementData(bw);
      bw.Write(Station);
      bw.Write(sections.Count);
      for (int i = 0; i < sections.Count; i++)
        sections[i].Write(bw);
    }
    /// <summary>
    /// Reads the object from the binary file
    /// </summary>
    /// <param name="br">The binary reader</param>
    public override void Read(BinaryReader br)
    {
      // Read does not consume the type string; the caller has already read it to pick this class.
      ReadElementData(br);
      Station = br.ReadDouble();
      int count = br.ReadInt32();
      for (int i = 0; i < count; i++)
      {
        ExportAppliedSubAssembly section = new ExportAppliedSubAssembly();
        section.Read(br);
        sections.Add(section);
      }
    }
    /// <summary>
    /// Returns the first link in the corridor with generated faces (triangles)
    /// The point list from that link is used to output the corridor strings.
    /// </summary>
    /// <returns>The first face generating link in the corridor</returns>
    public ExportCalculatedLink GetFirstFaceGeneratingLink()
    {
      // Sub-assemblies and then links are scanned in list order, so the first face link of the
      // earliest sub-assembly wins. Returns null when no link has faces.
      for (int i = 0; i < sections.Count; i++)
      {
        for (int j = 0; j < sections[i].CalculatedLinks.Count; j++)
        {
          if (!sections[i].CalculatedLinks[j].NoFace)
          {
            return sections[i].CalculatedLinks[j];
          }
        }
      }
      return null;
    }
    /// <summary>
    /// First we iterate through the sub-assembly applications and look for matching sub-assembly names.
    ///
    /// Then we look for a generated link with triangles that has a
    /// matching set of three corridor codes (horiz, vert, misc).  This link is
    /// given back to the caller, where it can find the first merge point in the link after
    /// the link that has the matching codes.  The merge point is matched up against points
    /// in our original link list and we swap order if we have to do to get them in a connected
    /// sequence.  This is how we try to get the points connected into the exact same order that
    /// the corridor expects to connect the end points.
    /// </summary>
    /// <param name="subAsm">The sub-assembly we're looking for matching links in.</param>
    /// <param name="link">The link we're looking for matching codes with.</param>
    /// <returns>The matching link</returns>
    public ExportCalculatedLink FindMatchingLink(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        // macro name needs to match.
        if (string.Compare(subAsm.SubAssemblyDbEntity.Name, section.SubAssemblyDbEntity.Name, System.StringComparison.InvariantCultureIgnoreCase) == 0
            && subAsm.IsLeft == section.IsLeft)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.PreviousLinkInStrip == null)
              if (secondLk.HasIdenticalCorridorCodes(link.CorridorCodes)
                && link.OriginalIndex == secondLk.OriginalIndex)
                return secondLk;
          }
        }
      }
      return null;
    }

    /// <summary>
    /// Same as FindMatchingLink, except the open end checked is NextLinkInStrip. Returns the first
    /// match in list order, or null.
    /// </summary>
    public ExportCalculatedLink FindNoNextMatchingRegionLink(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        // macro name needs to match.
        if (section.IsLeft == subAsm.IsLeft
            && string.Compare(subAsm.SubAssemblyDbEntity.Name, section.SubAssemblyDbEntity.Name, System.StringComparison.InvariantCultureIgnoreCase) == 0)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.NextLinkInStrip == null)
              if (secondLk.HasIdenticalCorridorCodes(link.CorridorCodes) && link.OriginalIndex == secondLk.OriginalIndex)
                return secondLk;
          }
        }
      }
      return null;
    }

    /// <summary>
    /// This does the same test as FindMatchingLink: same name, same side, no previous link, same
    /// codes, same OriginalIndex.
    /// </summary>
    public ExportCalculatedLink FindNoPreviousMatchingRegionLink(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        // macro name needs to match.
        if (section.IsLeft == subAsm.IsLeft
            && string.Compare(subAsm.SubAssemblyDbEntity.Name, section.SubAssemblyDbEntity.Name, System.StringComparison.InvariantCultureIgnoreCase) == 0)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.PreviousLinkInStrip == null)
              if (secondLk.HasIdenticalCorridorCodes(link.CorridorCodes) && link.OriginalIndex == secondLk.OriginalIndex)
                return secondLk;
          }
        }
      }
      return null;
    }

    /// <summary>
    /// Matches on the bare class name, or the macro name when there is none, and drops the
    /// OriginalIndex check, so links in a different position can match.
    /// </summary>
    public ExportCalculatedLink FindNoNextMatchingRegionLinkByBareClass(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        // bare class or macro name needs to match.
        if (section.IsLeft == subAsm.IsLeft
            && string.Compare(subAsm.SubAssemblyDbEntity.EitherBareClassOrMacroName, section.SubAssemblyDbEntity.EitherBareClassOrMacroName, System.StringComparison.InvariantCultureIgnoreCase) == 0)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.NextLinkInStrip == null)
              if (secondLk.HasIdenticalCorridorCodes(link.CorridorCodes))
                return secondLk;
          }
        }
      }
      return null;
    }
    public ExportCalculatedLink FindNoPreviousMatchingRegionLinkByBareClass(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        // bare class or macro name needs to match.
        if (section.IsLeft == subAsm.IsLeft
            && string.Compare(subAsm.SubAssemblyDbEntity.EitherBareClassOrMacroName, section.SubAssemblyDbEntity.EitherBareClassOrMacroName, System.StringComparison.InvariantCultureIgnoreCase) == 0)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.PreviousLinkInStrip == null)
              if (secondLk.HasIdenticalCorridorCodes(link.CorridorCodes))
                return secondLk;
          }
        }
      }
      return null;
    }
    /// <summary>
    /// Matches on bare class or macro name and side only; the link argument is never read, so any
    /// open face link qualifies.
    /// </summary>
    public ExportCalculatedLink FindNoNextMatchingRegionLinkByBareClassNoCodes(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        // bare class or macro name needs to match.
        if (section.IsLeft == subAsm.IsLeft
            && string.Compare(subAsm.SubAssemblyDbEntity.EitherBareClassOrMacroName, section.SubAssemblyDbEntity.EitherBareClassOrMacroName, System.StringComparison.InvariantCultureIgnoreCase) == 0)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.NextLinkInStrip == null)
              return secondLk;
          }
        }
      }
      return null;
    }
    public ExportCalculatedLink FindNoPreviousMatchingRegionLinkByBareClassNoCodes(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        // bare class or macro name needs to match.
        if (section.IsLeft == subAsm.IsLeft
            && string.Compare(subAsm.SubAssemblyDbEntity.EitherBareClassOrMacroName, section.SubAssemblyDbEntity.EitherBareClassOrMacroName, System.StringComparison.InvariantCultureIgnoreCase) == 0)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.PreviousLinkInStrip == null)
              return secondLk;
          }
        }
      }
      return null;
    }
    /// <summary>
    /// Sub-assembly names are ignored here; only side, open end and corridor codes must match.
    /// </summary>
    public ExportCalculatedLink FindNoNextMatchingRegionLinkByCodes(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        if (section.IsLeft == subAsm.IsLeft)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.NextLinkInStrip == null)
              if (secondLk.HasIdenticalCorridorCodes(link.CorridorCodes))
                return secondLk;
          }
        }
      }
      return null;
    }
    public ExportCalculatedLink FindNoPreviousMatchingRegionLinkByCodes(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        if (section.IsLeft == subAsm.IsLeft)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.PreviousLinkInStrip == null)
              if (secondLk.HasIdenticalCorridorCodes(link.CorridorCodes))
                return secondLk;
          }
        }
      }
      return null;
    }
    /// <summary>
    /// The loosest search: the first face link on the same side with no next link, whatever its
    /// codes or sub-assembly. The link argument is unused.
    /// </summary>
    public ExportCalculatedLink FindNoNextMatchingRegionLinkNoClassNoCodes(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        if (section.IsLeft == subAsm.IsLeft)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.NextLinkInStrip == null)
              return secondLk;
          }
        }
      }
      return null;
    }
    public ExportCalculatedLink FindNoPreviousMatchingRegionLinkNoClassNoCodes(ExportAppliedSubAssembly subAsm, ExportCalculatedLink link)
    {
      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        if (section.IsLeft == subAsm.IsLeft)
        {
          for (int k = 0; k < section.CalculatedLinks.Count; k++)
          {
            ExportCalculatedLink secondLk = section.CalculatedLinks[k];
            // a link we can use is one with faces and it must be an unconnected link.
            if (!secondLk.NoFace && secondLk.PreviousLinkInStrip == null)
              return secondLk;
          }
        }
      }
      return null;
    }
    /// <summary>
    /// This method returns a list of all links that have marked as unconnected to the next link in the section and
    /// have face generating links.  These links will generate a taper that needs to be sealed with a link from the next subassembly.
    ///
    /// Direction is specified as the last parameter.
    /// </summary>
    /// <returns>A collection of unconnected links</returns>
    public IList<ExportCalculatedLink> GetLinksUnconnectNext(bool isLeft)
    {
      List<ExportCalculatedLink> outputLinks = new List<ExportCalculatedLink>();

      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];

        if (section.IsLeft != isLeft) continue;

        for (int buzz = 0; buzz < section.CalculatedLinks.Count; buzz++)
        {
          ExportCalculatedLink link = section.CalculatedLinks[buzz];

          if (!link.NoFace && link.NextLinkInStrip == null)
          {
            outputLinks.Add(link);
          }
        }
      }

      return outputLinks;
    }
    /// <summary>
    /// This method returns a list of all links that have marked as unconnected to the previous link in the section and
    /// have face generating links.  These links will generate a taper that needs to be sealed with a link from the previous subassembly.
    ///
    /// Direction is specified as the last parameter.
    /// </summary>
    /// <returns>A collection of unconnected links</returns>
    public IList<ExportCalculatedLink> GetLinksUnconnectPrevious(bool isLeft)
    {
      List<ExportCalculatedLink> outputLinks = new List<ExportCalculatedLink>();

      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];

        if (section.IsLeft != isLeft) continue;

        for (int buzz = 0; buzz < section.CalculatedLinks.Count; buzz++)
        {
          ExportCalculatedLink link = section.CalculatedLinks[buzz];

          if (!link.NoFace && link.PreviousLinkInStrip == null)
          {
            outputLinks.Add(link);
          }
        }
      }

      return outputLinks;
    }
    /// <summary>
    /// This method returns a list of all face generating links of the sub-assemblies on the
    /// specified side.
    /// </summary>
    /// <returns>A collection of face generating links</returns>
    public IList<ExportCalculatedLink> GetFaceGeneratingLinks(bool isLeft)
    {
      List<ExportCalculatedLink> outputLinks = new List<ExportCalculatedLink>();

      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];

        if (section.IsLeft != isLeft) continue;

        for (int buzz = 0; buzz < section.CalculatedLinks.Count; buzz++)
        {
          ExportCalculatedLink link = section.CalculatedLinks[buzz];

          if (!link.NoFace)
          {
            outputLinks.Add(link);
          }
        }
      }

      return outputLinks;
    }
    /// <summary>
    /// This method returns a list of all links that have face generating links in either direction
    /// left to right or right to left.  Direction is specified as the last parameter.
    /// </summary>
    /// <returns>A collection of face generating links</returns>
    public IList<ExportCalculatedLink> GetFaceGeneratingLinksByDirection(bool isLeft)
    {
      List<ExportCalculatedLink> outputLinks = new List<ExportCalculatedLink>();

      for (int index = 0; index < sections.Count; index++)
      {
        ExportAppliedSubAssembly section = sections[index];
        // Every sub-assembly is scanned whatever its side; the direction comes only from how the
        // link's offset changes.
        for (int buzz = 0; buzz < section.CalculatedLinks.Count; buzz++)
        {
          ExportCalculatedLink link = section.CalculatedLinks[buzz];
          if (!link.NoFace)
          {
            if (isLeft)
            {
              // Index 1 of StationOffsetElevationToSubassembly is the offset. A link counts as
              // leftward when its end offset is lower than its start, for example 0 to -3.5. Links
              // with equal offsets go in neither list.
              if (link.CalculatedPoints[1].StationOffsetElevationToSubassembly[1] < link.CalculatedPoints[0].StationOffsetElevationToSubassembly[1])
              {
                outputLinks.Add(link);
              }
            }
            else
            {
              if (link.CalculatedPoints[1].StationOffsetElevationToSubassembly[1] > link.CalculatedPoints[0].StationOffsetElevationToSubassembly[1])
              {
                outputLinks.Add(link);
              }
            }
          }
        }
      }
      return outputLinks;
    }
    public override string AsString()
    {
      StringBuilder sb = new StringBuilder();
      sb.Append(base.AsString());
      return sb.ToString();
    }

  }
}
