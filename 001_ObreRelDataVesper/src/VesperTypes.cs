/*
 * Reads and writes Civil 3D data in the Vesper binary format: a calculated link record, a surface
 * tag element, a scene shift info element and a featureline record, plus the element type and
 * exception reason enums. Each Read consumes fields from a BinaryReader in exactly the order the
 * matching Write emits them, and the doublePrecision flag picks 8-byte doubles or 4-byte singles
 * for floating values, with double as the default in the parameterless overloads. The two element
 * subclasses seek to their FilePosition, read a chunk length, read their own fields and then their
 * child Elements; on write they open a chunk head, write fields and children, then call
 * WriteChunkLength with the start position and store it as FilePosition. The two Dump classes have
 * no chunk framing and are read and written inline by whoever holds them. Any failure is rethrown
 * as a VesperException with the FileIO reason.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Collections;
using Ignytion;
using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper
{
  /// <summary>
  /// DumpCivil3DCalculatedLink
  /// </summary>
  public class DumpCivil3DCalculatedLink
  {
    //
    // PUBLIC FIELDS
    //

    public int Index { get; set; }
    public int OriginalDirection { get; set; }
    public bool IsNullLink { get; set; }
    public bool IsInverted { get; set; }

    public double Length { get; set; }
    public double Slope { get; set; }

    public string NextLink { get; set; }
    public string PreviousLink { get; set; }
    public string NextMeshLink { get; set; }
    public string PreviousMeshLink { get; set; }

    /// <summary>
    /// Exposes the internal list. Read appends corridor codes and calculated points without
    /// emptying them first, so call Clear before reading into an instance that already holds data.
    /// </summary>
    public IList<GeoVector3D> Coordinates { get { return _coordinates; } }
    public IList<string> CorridorCodes { get { return _corridorCodes; } }
    public IList<DumpCivil3DCalculatedPoint> CalculatedPoints { get { return _calculatedPoints; } }
    public string Guid { get; set; }

    //
    // PRIVATE FIELDS
    //

    private readonly List<DumpCivil3DCalculatedPoint> _calculatedPoints = new List<DumpCivil3DCalculatedPoint>();
    private readonly List<GeoVector3D> _coordinates = new List<GeoVector3D>();
    private readonly List<string> _corridorCodes = new List<string>();
        
    //
    // CONSTRUCTORS
    //

    public DumpCivil3DCalculatedLink()
    {
      Initialize();
    }

    //
    // PUBLIC METHODS
    //

    private void Initialize()
    {
    }

    /// <summary>
    /// Clear
    /// </summary>
    public void Clear(bool initialize)
    {
      // Each calculated point is cleared, with the same initialize flag, before the list itself is
      // emptied.
      for (var j = 0; j < _calculatedPoints.Count; j++)
      {
        _calculatedPoints[j].Clear(initialize);
      }

      _calculatedPoints.Clear();
      _coordinates.Clear();
      _corridorCodes.Clear();

      // Initialize is empty, so Clear leaves Guid, the link strings, Index, the flags, Length and
      // Slope unchanged.
      if (initialize) Initialize();
    }

    /// <summary>
    /// Read
    /// </summary>
    public void Read(BinaryReader br)
    {
      // The reader's flag must match the writer's, because Length and Slope take 8 bytes each as
      // doubles but 4 as singles, and the nested points use the same flag.
      Read(br, true);
    }

    /// <summary>
    /// Read
    /// </summary>
    public void Read(BinaryReader br, bool doublePrecision)
    {
      try
      {
        // Layout: Guid, four link strings, two Int32 values, two booleans, then corridor codes,
        // coordinates, calculated points, and finally Length and Slope.
        Guid = VesperFormat.ReadBinString(br);

        NextLink = VesperFormat.ReadBinString(br);
        PreviousLink = VesperFormat.ReadBinString(br);
        NextMeshLink = VesperFormat.ReadBinString(br);
        PreviousMeshLink = VesperFormat.ReadBinString(br);

        Index = br.ReadInt32();
        OriginalDirection = br.ReadInt32();
        IsNullLink = br.ReadBoolean();
        IsInverted = br.ReadBoolean();

        // A count prefix precedes each list. A count of zero reads nothing further for that list.
        var corridorCodeCount = br.ReadInt32();
        for (var j = 0; j < corridorCodeCount; j++)
        {
          _corridorCodes.Add(VesperFormat.ReadBinString(br));
        }

        var coordinateCount = br.ReadInt32();
        // The coordinate count is read here and handed to VesperFormat.Read, which consumes the
        // coordinates themselves at the chosen precision.
        VesperFormat.Read(br, _coordinates, coordinateCount, doublePrecision);

        var calculatedPointCount = br.ReadInt32();
        for (var j = 0; j < calculatedPointCount; j++)
        {
          // A fresh point is created for every record, so none are reused from earlier reads.
          var calculatedPoint = new DumpCivil3DCalculatedPoint();
          calculatedPoint.Read(br, doublePrecision);
          _calculatedPoints.Add(calculatedPoint);
        }

        // Length and Slope come last in the record, after every nested point.
        if (doublePrecision)
        {
          Length = br.ReadDouble();
          Slope = br.ReadDouble();
        }
        else
        {
          Length = br.ReadSingle();
          Slope = br.ReadSingle();
        }
      }
      catch (Exception e)
      {
        // The message names DumpCivil3DContainer, not a type of its own, and the original
        // exception is kept as the inner exception.
        throw new VesperException(
          string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer),
          e, VesperExceptionReason.FileIO);
      }
    }
       
    /// <summary>
    /// Write
    /// </summary>
    public void Write(BinaryWriter bw)
    {
      Write(bw, true);
    }

    /// <summary>
    /// Write
    /// </summary>
    public void Write(BinaryWriter bw, bool doublePrecision)
    {
      try
      {
        // Mirrors Read step for step. Any field added here must be added at the same position in
        // Read.
        VesperFormat.WriteBinString(bw, Guid);

        VesperFormat.WriteBinString(bw, NextLink);
        VesperFormat.WriteBinString(bw, PreviousLink);
        VesperFormat.WriteBinString(bw, NextMeshLink);
        VesperFormat.WriteBinString(bw, PreviousMeshLink);

        bw.Write(Index);
        bw.Write(OriginalDirection);
        bw.Write(IsNullLink);
        bw.Write(IsInverted);

        // Counts are written before their items so Read knows how many entries to consume.
        bw.Write(_corridorCodes.Count);
        foreach (var corridorCode in _corridorCodes)
        {
          VesperFormat.WriteBinString(bw, corridorCode);
        }

        bw.Write(_coordinates.Count);
        VesperFormat.Write(bw, _coordinates, doublePrecision);

        bw.Write(_calculatedPoints.Count);
        foreach (var calculatedPoint in _calculatedPoints)
        {
          calculatedPoint.Write(bw, doublePrecision);
        }

        if (doublePrecision)
        {
          bw.Write(Length);
          bw.Write(Slope);
        }
        else
        {
          // Single precision rounds large values. For example, a Length of 1234567.891 becomes
          // 1234567.875, because singles near that size are spaced 0.125 apart.
          bw.Write((float)Length);
          bw.Write((float)Slope);
        }
      }
      catch (Exception e)
      {
        throw new VesperException(
          string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer),
          e, VesperExceptionReason.FileIO);
      }
    }
  }

  /// <summary>
  /// VesperTagCivil3DSurface.
  /// </summary>
  public class VesperTagCivil3DSurface : VesperElement
  {
    //
    // PROPERTIES
    //

    public override VesperElementType ElementType { get { return VesperElementType.TagCivil3DSurface; } }
    /// <summary>
    /// Version number reported for this element type.
    /// </summary>
    public override int ElementVersion { get { return 1; } }

    public override bool AllowIndividualReading { get { return false; } }
    public override bool AllowSelection { get { return false; } }

    public string Handle { get; set; }
    public string Description { get; set; }
    public string LayerName { get; set; }
    public string MaterialName { get; set; }
    public int PointCount { get; set; }
    public int FaceCount { get; set; }

    public int MaterialId { get; set; }
    public double MappingURepeat { get; set; }
    public double MappingVRepeat { get; set; }

    //
    // CONSTRUCTORS
    //

    public VesperTagCivil3DSurface()
    {
      Initialize();
    }

    /// <summary>
    /// Initialize runs first and every field is then overwritten, so its defaults matter only for
    /// the parameterless constructor and for Clear.
    /// </summary>
    public VesperTagCivil3DSurface(
      string handle, string description, string layerName, string materialName, int materialId,
      double mappingURepeat, double mappingVRepeat, int pointCount, int faceCount)
    {
      Initialize();

      Handle = handle;
      Description = description;
      LayerName = layerName;
      MaterialName = materialName;
      MaterialId = materialId;
      MappingURepeat = mappingURepeat;
      MappingVRepeat = mappingVRepeat;
      PointCount = pointCount;
      FaceCount = faceCount;
    }

    //
    // PUBLIC METHODS
    //

    private void Initialize()
    {
      Handle = string.Empty;
      Description = string.Empty;
      LayerName = string.Empty;
      MaterialName = string.Empty;
      // The counts and MaterialId start at -1. These defaults are written out unchanged if nothing
      // assigns them.
      PointCount = -1;
      FaceCount = -1;

      MaterialId = -1;
      // Texture repeats start at 1 rather than 0.
      MappingURepeat = 1;
      MappingVRepeat = 1;
    }

    /// <summary>
    /// Read
    /// </summary>
    public override void Read(BinaryReader br)
    {
      Read(br, true);
    }

    /// <summary>
    /// Read
    /// </summary>
    public override void Read(BinaryReader br, bool doublePrecision)
    {
      try
      {
        // Seeks to FilePosition first, so reading does not depend on where the stream currently
        // stands. FilePosition must already hold this chunk's start.
        br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);

        // The chunk length is read only to move past it; its value is not used.
        VesperFormat.ReadChunkLength(br, doublePrecision);

        Handle = VesperFormat.ReadBinString(br);
        Description = VesperFormat.ReadBinString(br);
        LayerName = VesperFormat.ReadBinString(br);
        MaterialName = VesperFormat.ReadBinString(br);

        MaterialId = br.ReadInt32();

        // Only the mapping repeats vary with precision. MaterialId, PointCount and FaceCount are
        // always Int32.
        if (doublePrecision)
        {
          MappingURepeat = br.ReadDouble();
          MappingVRepeat = br.ReadDouble();
        }
        else
        {
          MappingURepeat = br.ReadSingle();
          MappingVRepeat = br.ReadSingle();
        }

        PointCount = br.ReadInt32();
        FaceCount = br.ReadInt32();
            
        // Children are read straight after this element's fields, in list order. Read creates no
        // children, so Elements must already hold objects of the right types in the order they
        // were written.
        for (var j = 0; j < Elements.Count; j++)
        {
          Elements[j].Read(br, doublePrecision);
        }
      }
      catch (Exception e)
      {
        throw new VesperException(
          string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType), 
          e, VesperExceptionReason.FileIO);
      }

      // IsRead is set only when every step succeeded, because the catch block rethrows before
      // reaching this line.
      IsRead = true;
    }

    /// <summary>
    /// Write
    /// </summary>
    public override void Write(BinaryWriter bw)
    {
      Write(bw, true);
    }

    /// <summary>
    /// Write
    /// </summary>
    public override void Write(BinaryWriter bw, bool doublePrecision)
    {
      // Stays -1 if WriteChunkHead itself throws.
      long chunkStart = -1;

      try
      {
        // WriteChunkHead returns the chunk's start position, which WriteChunkLength later receives
        // to finish the chunk.
        chunkStart = VesperFormat.WriteChunkHead(bw, doublePrecision);
            
        VesperFormat.WriteBinString(bw, Handle);
        VesperFormat.WriteBinString(bw, Description);
        VesperFormat.WriteBinString(bw, LayerName);
        VesperFormat.WriteBinString(bw, MaterialName);

        bw.Write(MaterialId);

        if (doublePrecision)
        {
          bw.Write(MappingURepeat);
          bw.Write(MappingVRepeat);
        }
        else
        {
          bw.Write((float)MappingURepeat);
          bw.Write((float)MappingVRepeat);
        }

        bw.Write(PointCount);
        bw.Write(FaceCount);

        // Children are written inside this chunk, before WriteChunkLength is called, so they fall
        // within the chunk.
        for (var j = 0; j < Elements.Count; j++)
        {
          Elements[j].Write(bw, doublePrecision);
        }

        VesperFormat.WriteChunkLength(bw, doublePrecision, chunkStart);
      }
      catch (Exception e)
      {
        throw new VesperException(
          string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType),
          e, VesperExceptionReason.FileIO);
      }
        
      // FilePosition becomes the chunk start, so a later Read on the same stream seeks back to the
      // data just written.
      IsWritten = true;
      FilePosition = chunkStart;
    }

    /// <summary>
    /// Clear
    /// </summary>
    public override void Clear(bool initialize, bool removeElements)
    {
      // The base class clears its own state and children first; this element's fields are then
      // reset only when initialize is true.
      base.Clear(initialize, removeElements);

      if (initialize) Initialize();
    }

    /// <summary>
    /// Appends one "label : value" line per field after the base text. Numbers are formatted with
    /// the current culture, because AppendFormat is called without a format provider.
    /// </summary>
    public override string AsString()
    {
      var sb = new StringBuilder();

      sb.Append(base.AsString());

      sb.AppendFormat("Handle : {0}\n", Handle);
      sb.AppendFormat("Description : {0}\n", Description);
      sb.AppendFormat("Layer Name : {0}\n", LayerName);
      sb.AppendFormat("Material Name : {0}\n", MaterialName);

      sb.AppendFormat("Material ID : {0}\n", MaterialId);
      sb.AppendFormat("U Repeat : {0}\n", MappingURepeat);
      sb.AppendFormat("V Repeat : {0}\n", MappingVRepeat);

      sb.AppendFormat("Point Count : {0}\n", PointCount);
      sb.AppendFormat("Face Count : {0}\n", FaceCount);

      return sb.ToString();
    }
  }

  /// <summary>
  /// VesperInfoSceneShift.
  /// </summary>
  /// <remarks>
  /// The scene shift is applied to coordinates in read and write in applicable containers to give the impression that all coordinated are written as absolute values.
  /// </remarks>
  public class VesperInfoSceneShift : VesperElement
  {
    //
    // PROPERTIES
    //

    public override VesperElementType ElementType { get { return VesperElementType.InfoSceneShift; } }
    public override int ElementVersion { get { return 1; } }

    /// <summary>
    /// Unlike the surface tag, this element reports that it allows individual reading.
    /// </summary>
    public override bool AllowIndividualReading { get { return true; } }
    public override bool AllowSelection { get { return false; } }

    public double ShiftX { get; set; }
    public double ShiftY { get; set; }
    public double ShiftZ { get; set; }

    //
    // CONSTRUCTORS
    //

    /// <summary>
    /// VesperInfoSceneShift.
    /// </summary>
    public VesperInfoSceneShift()
    {
      Initialize();
    }

    /// <summary>
    /// Only X and Y are set here; ShiftZ keeps the 0 from Initialize.
    /// </summary>
    public VesperInfoSceneShift(double shiftX, double shiftY)
    {
      Initialize();

      ShiftX = shiftX;
      ShiftY = shiftY;
    }

    //
    // PUBLIC METHODS
    //

    private void Initialize()
    {
      // All three shift components are reset here, including on Clear with initialize.
      ShiftX = 0;
      ShiftY = 0;
      ShiftZ = 0;
    }

    /// <summary>
    /// Read
    /// </summary>
    public override void Read(BinaryReader br)
    {
      Read(br, true);
    }

    /// <summary>
    /// Read
    /// </summary>
    public override void Read(BinaryReader br, bool doublePrecision)
    {
      try
      {
        // Same seek-then-read pattern as the surface tag: FilePosition must point at this chunk.
        br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);

        VesperFormat.ReadChunkLength(br, doublePrecision);

        // Skips the three Int32 values that Write emits before the floating shifts. Only the
        // floating values are kept.
        for (var j = 0; j < 3; j++)
        {
          br.ReadInt32();
        }

        // Each shift takes 8 bytes as a double or 4 as a single, so the flag must match the one
        // used when writing.
        if (doublePrecision)
        {
          ShiftX = br.ReadDouble();
          ShiftY = br.ReadDouble();
          ShiftZ = br.ReadDouble();
        }
        else
        {
          ShiftX = br.ReadSingle();
          ShiftY = br.ReadSingle();
          ShiftZ = br.ReadSingle();
        }

        // Child elements follow the shift values and must already be present in Elements, in
        // order.
        for (var j = 0; j < Elements.Count; j++)
        {
          Elements[j].Read(br, doublePrecision);
        }
      }
      catch (Exception e)
      {
        throw new VesperException(
          string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), ElementType), e, VesperExceptionReason.FileIO);
      }

      IsRead = true;
    }

    /// <summary>
    /// Write
    /// </summary>
    public override void Write(BinaryWriter bw)
    {
      Write(bw, true);
    }

    /// <summary>
    /// Write
    /// </summary>
    public override void Write(BinaryWriter bw, bool doublePrecision)
    {
      long chunkStart = -1;

      try
      {
        chunkStart = VesperFormat.WriteChunkHead(bw, doublePrecision);
            
        // The integer casts truncate toward zero. For example, a ShiftX of 12345.9 is written as
        // 12345, and -7.8 as -7.
        bw.Write((int)ShiftX);
        bw.Write((int)ShiftY);
        bw.Write((int)ShiftZ);

        // The full shifts follow at the chosen precision. These are the values Read actually
        // assigns.
        if (doublePrecision)
        {
          bw.Write(ShiftX);
          bw.Write(ShiftY);
          bw.Write(ShiftZ);
        }
        else
        {
          bw.Write((float)ShiftX);
          bw.Write((float)ShiftY);
          bw.Write((float)ShiftZ);
        }

        for (var j = 0; j < Elements.Count; j++)
        {
          Elements[j].Write(bw, doublePrecision);
        }

        // Called after the children so the chunk includes them.
        VesperFormat.WriteChunkLength(bw, doublePrecision, chunkStart);
      }
      catch (Exception e)
      {
        throw new VesperException(
          string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), ElementType),
          e, VesperExceptionReason.FileIO);
      }
        
      IsWritten = true;
      // Records where this chunk starts for later reads.
      FilePosition = chunkStart;
    }

    /// <summary>
    /// Clear
    /// </summary>
    public override void Clear(bool initialize, bool removeElements)
    {
      base.Clear(initialize, removeElements);

      // With initialize true, all three shifts return to 0 after the base clear.
      if (initialize) Initialize();
    }

    public override string AsString()
    {
      var sb = new StringBuilder();
            
      sb.Append(base.AsString());

      sb.AppendFormat("Shift X : {0}\n", ShiftX);
      sb.AppendFormat("Shift Y : {0}\n", ShiftY);
      sb.AppendFormat("Shift Z : {0}\n", ShiftZ);

      return sb.ToString();
    }
  }

  /// <summary>
  /// DumpCivil3DFeatureline
  /// </summary>
  public class DumpCivil3DFeatureline
  {
    //
    // PUBLIC FIELDS
    //

    public IList<DumpCivil3DFeaturelinePoint> Points { get { return _points; } }

    /// <summary>
    /// Exposes the internal dictionary directly, so entries added by callers are what Write
    /// serializes.
    /// </summary>
    public IDictionary<int, IList<DumpCivil3DFeaturelinePoint>> PointsByRegion { get { return _pointsByRegion; } }

    public IDictionary<int, IList<int>> PointRangeByRegion { get { return _pointRangeByRegion; } }

    public int OffsetBaselineIndex { get; set; }
    public string Code { get; set; }

    public bool HasNoIntelligence { get; set; }
    public bool HasFewerThanTwoPoints { get; set; }
    public bool IsDuplicate { get; set; }
    public bool IsFromSinglePoint { get; set; }
    public bool HasRegionOnlyPoints { get; set; }
    public bool HasUnknownPoints { get; set; }

    //
    // PRIVATE FIELDS
    //

    private readonly List<DumpCivil3DFeaturelinePoint> _points = new List<DumpCivil3DFeaturelinePoint>();

    private readonly Dictionary<int, IList<DumpCivil3DFeaturelinePoint>> _pointsByRegion = new Dictionary<int, IList<DumpCivil3DFeaturelinePoint>>();
    private readonly Dictionary<int, IList<int>> _pointRangeByRegion = new Dictionary<int, IList<int>>();
        
    //
    // CONSTRUCTORS
    //

    public DumpCivil3DFeatureline()
    {
      Initialize();
    }

    //
    // PUBLIC METHODS
    //

    private void Initialize()
    {
    }

    /// <summary>
    /// Clear
    /// </summary>
    public void Clear(bool initialize)
    {
      // Each point in a region is cleared, then its list is emptied, before the dictionary is
      // cleared.
      foreach (var item in _pointsByRegion)
      {
        foreach (var point in item.Value)
        {
          point.Clear(initialize);
        }
        item.Value.Clear();
      }
      _pointsByRegion.Clear();

      foreach (var item in _pointRangeByRegion)
      {
        item.Value.Clear();
      }
      _pointRangeByRegion.Clear();

      // Points in the flat list are not cleared one by one here, unlike those held in the region
      // map.
      _points.Clear();

      if (initialize) Initialize();
    }

    /// <summary>
    /// Read
    /// </summary>
    public void Read(BinaryReader br)
    {
      Read(br, true);
    }

    /// <summary>
    /// Read
    /// </summary>
    public void Read(BinaryReader br, bool doublePrecision)
    {
      try
      {
        // Layout: Code, Int32 baseline index, six booleans, the flat point list, the region
        // ranges, then the region point lists.
        Code = VesperFormat.ReadBinString(br);

        OffsetBaselineIndex = br.ReadInt32();
        HasNoIntelligence = br.ReadBoolean();
        HasFewerThanTwoPoints = br.ReadBoolean();
        IsDuplicate = br.ReadBoolean();
        IsFromSinglePoint = br.ReadBoolean();
        HasRegionOnlyPoints = br.ReadBoolean();
        HasUnknownPoints = br.ReadBoolean();

        var pointCount = br.ReadInt32();
        for (var j = 0; j < pointCount; j++)
        {
          var point = new DumpCivil3DFeaturelinePoint();
          point.Read(br, doublePrecision);
          _points.Add(point);
        }

        // A region whose count is 0 is skipped and never added, so a region written with an empty
        // list is gone after a round trip.
        var pointRangeCount = br.ReadInt32();
        for (var j = 0; j < pointRangeCount; j++)
        {
          var region = br.ReadInt32();
          var count = br.ReadInt32();
          if (count == 0)
          {
            continue;
          }

          var indices = new List<int>();
          for (var k = 0; k < count; k++)
          {
            indices.Add(br.ReadInt32());
          }
          // Dictionary.Add throws on a repeated region key. That exception is caught below and
          // rethrown as a VesperException.
          _pointRangeByRegion.Add(region, indices);
        }

        // The second region section holds full point records, each read at the same precision as
        // the flat list.
        var pointCountByRegion = br.ReadInt32();
        for (var j = 0; j < pointCountByRegion; j++)
        {
          var region = br.ReadInt32();
          var count = br.ReadInt32();
          if (count == 0)
          {
            continue;
          }

          var points = new List<DumpCivil3DFeaturelinePoint>();
          for (var k = 0; k < count; k++)
          {
            var point = new DumpCivil3DFeaturelinePoint();
            point.Read(br, doublePrecision);
            points.Add(point);
          }
          // Each region gets a new list of freshly created points, separate from the objects in
          // _points.
          _pointsByRegion.Add(region, points);
        }
      }
      catch (Exception e)
      {
        throw new VesperException(
          string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer),
          e, VesperExceptionReason.FileIO);
      }
    }
       
    /// <summary>
    /// Write
    /// </summary>
    public void Write(BinaryWriter bw)
    {
      Write(bw, true);
    }

    /// <summary>
    /// Write
    /// </summary>
    public void Write(BinaryWriter bw, bool doublePrecision)
    {
      try
      {
        // Field order here must match Read exactly.
        VesperFormat.WriteBinString(bw, Code);

        bw.Write(OffsetBaselineIndex);
        bw.Write(HasNoIntelligence);
        bw.Write(HasFewerThanTwoPoints);
        bw.Write(IsDuplicate);
        bw.Write(IsFromSinglePoint);
        bw.Write(HasRegionOnlyPoints);
        bw.Write(HasUnknownPoints);

        bw.Write(_points.Count);
        foreach (var point in _points)
        {
          point.Write(bw, doublePrecision);
        }

        // Regions are written in the dictionary's enumeration order. Read does not depend on that
        // order, because it keys each entry by the region number stored with it.
        bw.Write(_pointRangeByRegion.Count);
        foreach (var item in _pointRangeByRegion)
        {
          bw.Write(item.Key);
          // Empty lists are still written with a count of 0, which Read then skips.
          bw.Write(item.Value.Count);
          foreach (var index in item.Value)
          {
            bw.Write(index);
          }
        }

        bw.Write(_pointsByRegion.Count);
        foreach (var item in _pointsByRegion)
        {
          bw.Write(item.Key);
          bw.Write(item.Value.Count);
          foreach (var point in item.Value)
          {
            point.Write(bw, doublePrecision);
          }
        }
      }
      catch (Exception e)
      {
        throw new VesperException(
          string.Format(CultureInfo.InvariantCulture, Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer),
          e, VesperExceptionReason.FileIO);
      }
    }
  }

  /// <summary>
  /// Each member has an explicit number from 0 to 24, and ElementType overrides return one of them.
  /// DumpCivil3DContainer is also the type named in the Dump classes' error messages.
  /// </summary>
  public enum VesperElementType
  {
    Undefined = 0,
    External = 1,

    ThirdPartyExtension = 2,

    StringCollection = 3,
    IndexedStringCollection = 4,

    TriangleMesh = 5,

    Shape = 6,

    Civil3DPointGroup = 7,
    Civil3DPipeNetwork = 8,
    ContainerCivil3DSite = 9,
    TagCivil3DSurface = 10,
    TagCivil3DAlignment = 11,

    TagCivil3DLandFeatureLine = 12,

    TagCivil3DCorridorBaseLine = 13,
    TagCivil3DCorridorRegion = 14,
    TagCivil3DCorridorFeatureLine = 15,
    TagCivil3DCorridorSurface = 16,
    TagCivil3DCorridorSurfaceFaceLinkCodes = 17,
    TagCivil3DCorridorSurfaceVertexStationsOffsetsElevations = 18,
    TagCivil3DCorridorSurfaceVertexPointCodes = 19,
    TagCivil3DCorridorSurfaceFaceStatus = 20,
    TagCivil3DCorridorSurfaceFaceData = 21,

    InfoCivil3DSource = 22,

    InfoSceneShift = 23,

    DumpCivil3DContainer = 24,
  }

  /// <summary>
  /// Vesper exception reason.
  /// </summary>
  public enum VesperExceptionReason
  {
    /// <summary>
    /// Unknown is 0 and so is the enum's default value.
    /// </summary>
    Unknown = 0,

    /// <summary>
    /// General exception thrown by Vesper.
    /// </summary>
    General = 1,

    /// <summary>
    /// Exception thrown when creating class instances.
    /// </summary>
    Creation = 2,

    /// <summary>
    /// Exception thrown when reading/writing to a file.
    /// </summary>
    FileIO = 3,

    /// <summary>
    /// Exception thrown when dealing with geometry.
    /// </summary>
    Geometry = 4,
  }
}
