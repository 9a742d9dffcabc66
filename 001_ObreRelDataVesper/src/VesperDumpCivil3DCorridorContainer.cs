/*
 * Defines a corridor offset baseline record and the container element that holds the dumped Civil
 * 3D data. The baseline is plain data serialized as a flat sequence of fields and count-prefixed
 * collections, with no chunk framing. The container is a VesperElement chunk: a filename,
 * count-prefixed lists of subassemblies, assemblies and corridors in that order, then its child
 * elements, with the chunk length back-patched at the end. Each Read mirrors its Write field for
 * field, and both precision modes must match on the two sides. Clear on either type cascades Clear
 * to the objects it holds before emptying the lists.
 */
using System;
using System.Collections.Generic;
using System.Globalization; // CultureInfo
using System.IO;
using ObreRel.Core.Geo;

namespace ObreRel.Data.Vesper
{
  /// <summary>
  /// Not a VesperElement, so it has no chunk head or FilePosition; its bytes sit inline inside
  /// whatever record writes it.
  /// </summary>
  public class DumpCivil3DCorridorOffsetBaseline
  {
    #region Fields
    private readonly List<GeoVector3D> _coordinates = new List<GeoVector3D>();
    private readonly List<DumpCivil3DFeatureline> _featureLines = new List<DumpCivil3DFeatureline>();
    private readonly List<DumpCivil3DIntelligentFeatureline> _intelligentFeatureLines = new List<DumpCivil3DIntelligentFeatureline>();
    /// <summary>
    /// Keyed groups of feature lines; Read only adds a key whose group is non-empty, so a key
    /// written with an empty list is gone after a round trip.
    /// </summary>
    private readonly Dictionary<string, IList<DumpCivil3DIntelligentFeatureline>> _lateralIntelligentFeatureLines = new Dictionary<string, IList<DumpCivil3DIntelligentFeatureline>>();
    private readonly Dictionary<string, IList<DumpCivil3DSinglePointFeatureline>> _lateralSinglePointFeatureLines = new Dictionary<string, IList<DumpCivil3DSinglePointFeatureline>>();
    private readonly List<DumpCivil3DSinglePointFeatureline> _singlePointFeatureLines = new List<DumpCivil3DSinglePointFeatureline>();
    private readonly List<double> _sortedStations = new List<double>();
    /// <summary>
    /// Keyed by a station value; Read uses Dictionary.Add, so a repeated key in the stream throws,
    /// and the exception is rethrown as a VesperException.
    /// </summary>
    private readonly Dictionary<double, double> _sortedStationsOnMain = new Dictionary<double, double>();
    #endregion

    #region Properties
    public IList<GeoVector3D> Coordinates { get { return _coordinates; } }

    public IList<double> SortedStations { get { return _sortedStations; } }

    public IDictionary<double, double> SortedStationsOnMain { get { return _sortedStationsOnMain; } }

    public List<DumpCivil3DFeatureline> FeatureLines { get { return _featureLines; } }

    public List<DumpCivil3DIntelligentFeatureline> IntelligentFeatureLines { get { return _intelligentFeatureLines; } }

    public Dictionary<string, IList<DumpCivil3DIntelligentFeatureline>> LateralIntelligentFeatureLines { get { return _lateralIntelligentFeatureLines; } }

    public List<DumpCivil3DSinglePointFeatureline> SinglePointFeatureLines { get { return _singlePointFeatureLines; } }

    public Dictionary<string, IList<DumpCivil3DSinglePointFeatureline>> LateralSinglePointFeatureLines { get { return _lateralSinglePointFeatureLines; } }

    public Int32 Index { get; set; }

    public string Name { get; set; }

    public string DisplayName { get; set; }

    public string Description { get; set; }

    public double StartStation { get; set; }

    public double EndStation { get; set; }

    public double StartStationOnMain { get; set; }

    public double EndStationOnMain { get; set; }

    public string AlignmentHandle { get; set; }

    public string ProfileHandle { get; set; }
    #endregion

    #region Constructor
    public DumpCivil3DCorridorOffsetBaseline()
    {
      Initialize();
    } // Constructor
    #endregion

    #region Private Functions
    private void Initialize()
    {
    } // Initialize
    #endregion

    #region Public Functions
    /// <summary>
    /// Empties every collection and cascades Clear with the same flag to every feature line; scalar
    /// properties such as Name, Index and the start and end stations keep their values.
    /// </summary>
    public void Clear(bool initialize)
    {
      for (Int32 i = 0; i < _featureLines.Count; i++)
        _featureLines[i].Clear(initialize);
      _featureLines.Clear();

      for (Int32 i = 0; i < _intelligentFeatureLines.Count; i++)
        _intelligentFeatureLines[i].Clear(initialize);
      _intelligentFeatureLines.Clear();

      for (Int32 i = 0; i < _singlePointFeatureLines.Count; i++)
        _singlePointFeatureLines[i].Clear(initialize);
      _singlePointFeatureLines.Clear();

      foreach (KeyValuePair<string, IList<DumpCivil3DIntelligentFeatureline>> kvp in _lateralIntelligentFeatureLines)
      {
        foreach (DumpCivil3DIntelligentFeatureline featureLine in kvp.Value)
          featureLine.Clear(initialize);
        // Only the list held as the value is cleared, not the dictionary, so enumerating the
        // dictionary stays valid during the loop.
        kvp.Value.Clear();
      }
      _lateralIntelligentFeatureLines.Clear();
      foreach (KeyValuePair<string, IList<DumpCivil3DSinglePointFeatureline>> kvp in _lateralSinglePointFeatureLines)
      {
        foreach (DumpCivil3DSinglePointFeatureline featureLine in kvp.Value)
          featureLine.Clear(initialize);
        kvp.Value.Clear();
      }
      _lateralSinglePointFeatureLines.Clear();

      _coordinates.Clear();
      _sortedStations.Clear();
      _sortedStationsOnMain.Clear();

      if (initialize)
        Initialize();
    } // Clear

    public void Read(BinaryReader br)
    {
      Read(br, true);
    } // Read

    public void Read(BinaryReader br, bool doublePrecision)
    {
      try
      {
        // Read appends to the existing collections and never clears them; on a reused instance,
        // duplicate station keys or lateral keys make Add throw.
        Index = br.ReadInt32();
        Name = VesperFormat.ReadBinString(br);
        DisplayName = VesperFormat.ReadBinString(br);
        Description = VesperFormat.ReadBinString(br);
        AlignmentHandle = VesperFormat.ReadBinString(br);
        ProfileHandle = VesperFormat.ReadBinString(br);

        Int32 count = br.ReadInt32();
        // The count is read here and passed in, matching Write, which writes the count itself
        // before VesperFormat.Write.
        VesperFormat.Read(br, _coordinates, count, doublePrecision);

        count = br.ReadInt32();
        if (doublePrecision)
        {
          for (Int32 i = 0; i < count; i++)
            _sortedStations.Add(br.ReadDouble());
        }
        else
        {
          for (Int32 i = 0; i < count; i++)
            _sortedStations.Add(br.ReadSingle());
        }

        count = br.ReadInt32();
        if (doublePrecision)
        {
          for (Int32 i = 0; i < count; i++)
          {
            // C# evaluates arguments left to right, so the first value read is the key and the
            // second is the value, matching Write.
            _sortedStationsOnMain.Add(br.ReadDouble(), br.ReadDouble());
          }
        }
        else
        {
          // Single precision can merge keys: 100.000001 and 100.000002 are distinct doubles but
          // both become 100.0 as floats, so Add throws on the second.
          for (Int32 i = 0; i < count; i++)
            _sortedStationsOnMain.Add(br.ReadSingle(), br.ReadSingle());
        }

        count = br.ReadInt32();
        for (Int32 i = 0; i < count; i++)
        {
          DumpCivil3DFeatureline featureline = new DumpCivil3DFeatureline();
          featureline.Read(br, doublePrecision);
          _featureLines.Add(featureline);
        }

        count = br.ReadInt32();
        for (Int32 i = 0; i < count; i++)
        {
          DumpCivil3DIntelligentFeatureline featureline = new DumpCivil3DIntelligentFeatureline();
          featureline.Read(br, doublePrecision);
          _intelligentFeatureLines.Add(featureline);
        }

        count = br.ReadInt32();
        for (Int32 i = 0; i < count; i++)
        {
          DumpCivil3DSinglePointFeatureline featureline = new DumpCivil3DSinglePointFeatureline();
          featureline.Read(br, doublePrecision);
          _singlePointFeatureLines.Add(featureline);
        }

        count = br.ReadInt32();
        for (Int32 i = 0; i < count; i++)
        {
          string key = VesperFormat.ReadBinString(br);
          Int32 fCount = br.ReadInt32();

          // A zero-count entry consumes only its key string and count, and adds nothing to the
          // dictionary.
          if (fCount != 0)
          {
            List<DumpCivil3DIntelligentFeatureline> featureLines = new List<DumpCivil3DIntelligentFeatureline>();
            for (Int32 j = 0; j < fCount; j++)
            {
              DumpCivil3DIntelligentFeatureline featureLine = new DumpCivil3DIntelligentFeatureline();
              featureLine.Read(br, doublePrecision);
              featureLines.Add(featureLine);
            }
            _lateralIntelligentFeatureLines.Add(key, featureLines);
          }
        }

        count = br.ReadInt32();
        for (Int32 i = 0; i < count; i++)
        {
          string key = VesperFormat.ReadBinString(br);
          Int32 fCount = br.ReadInt32();

          if (fCount != 0)
          {
            List<DumpCivil3DSinglePointFeatureline> featureLines = new List<DumpCivil3DSinglePointFeatureline>();
            for (Int32 j = 0; j < fCount; j++)
            {
              DumpCivil3DSinglePointFeatureline featureLine = new DumpCivil3DSinglePointFeatureline();
              featureLine.Read(br, doublePrecision);
              featureLines.Add(featureLine);
            }
            _lateralSinglePointFeatureLines.Add(key, featureLines);
          }
        }

        // The start and end stations come last, after all the feature-line sections, so they
        // cannot be read until everything before them has been consumed.
        if (doublePrecision)
        {
          StartStation = br.ReadDouble();
          EndStation = br.ReadDouble();
          StartStationOnMain = br.ReadDouble();
          EndStationOnMain = br.ReadDouble();
        }
        else
        {
          StartStation = br.ReadSingle();
          EndStation = br.ReadSingle();
          StartStationOnMain = br.ReadSingle();
          EndStationOnMain = br.ReadSingle();
        }
      }
      catch (Exception ce)
      {
        // Errors are reported under the container's element type, since this class has no
        // ElementType of its own.
        throw new VesperException(String.Format(CultureInfo.InvariantCulture,
          Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer), ce, VesperExceptionReason.FileIO);
      }
    } // Read

    public void Write(BinaryWriter bw)
    {
      Write(bw, true);
    } // Write

    /// <summary>
    /// The field order here defines the layout Read expects: identity strings, coordinates,
    /// stations, station map, three feature-line lists, two keyed groups, then the four stations.
    /// </summary>
    public void Write(BinaryWriter bw, bool doublePrecision)
    {
      try
      {
        bw.Write(Index);
        VesperFormat.WriteBinString(bw, Name);
        VesperFormat.WriteBinString(bw, DisplayName);
        VesperFormat.WriteBinString(bw, Description);
        VesperFormat.WriteBinString(bw, AlignmentHandle);
        VesperFormat.WriteBinString(bw, ProfileHandle);

        bw.Write(_coordinates.Count);
        VesperFormat.Write(bw, _coordinates, doublePrecision);

        bw.Write(_sortedStations.Count);
        if (doublePrecision)
        {
          foreach (double dist in _sortedStations)
          {
            bw.Write(dist);
          }
        }
        else
        {
          foreach (double dist in _sortedStations)
          {
            // The single-precision branch narrows each station to float, so Read returns the
            // rounded value.
            bw.Write((float)dist);
          }
        }

        bw.Write(_sortedStationsOnMain.Count);
        if (doublePrecision)
        {
          foreach (var pair in _sortedStationsOnMain)
          {
            bw.Write(pair.Key);
            bw.Write(pair.Value);
          }
        }
        else
        {
          foreach (var pair in _sortedStationsOnMain)
          {
            bw.Write((float)pair.Key);
            bw.Write((float)pair.Value);
          }
        }

        bw.Write(_featureLines.Count);
        foreach (DumpCivil3DFeatureline featureLine in _featureLines)
          featureLine.Write(bw, doublePrecision);

        bw.Write(_intelligentFeatureLines.Count);
        foreach (DumpCivil3DIntelligentFeatureline featureLine in _intelligentFeatureLines)
          featureLine.Write(bw, doublePrecision);

        bw.Write(_singlePointFeatureLines.Count);
        foreach (DumpCivil3DSinglePointFeatureline featureLine in _singlePointFeatureLines)
          featureLine.Write(bw, doublePrecision);

        // Every key is written, even one with zero feature lines, and Read then drops that key as
        // described for the dictionary field.
        bw.Write(_lateralIntelligentFeatureLines.Count);
        foreach (KeyValuePair<string, IList<DumpCivil3DIntelligentFeatureline>> kvp in _lateralIntelligentFeatureLines)
        {
          VesperFormat.WriteBinString(bw, kvp.Key);
          bw.Write(kvp.Value.Count);
          foreach (DumpCivil3DIntelligentFeatureline featureLine in kvp.Value)
            featureLine.Write(bw, doublePrecision);
        }

        bw.Write(_lateralSinglePointFeatureLines.Count);
        foreach (KeyValuePair<string, IList<DumpCivil3DSinglePointFeatureline>> kvp in _lateralSinglePointFeatureLines)
        {
          VesperFormat.WriteBinString(bw, kvp.Key);
          bw.Write(kvp.Value.Count);
          foreach (DumpCivil3DSinglePointFeatureline featureLine in kvp.Value)
            featureLine.Write(bw, doublePrecision);
        }

        if (doublePrecision)
        {
          bw.Write(StartStation);
          bw.Write(EndStation);
          bw.Write(StartStationOnMain);
          bw.Write(EndStationOnMain);
        }
        else
        {
          // Narrowed to float like the other single-precision values; Read widens them back to
          // double.
          bw.Write((float)StartStation);
          bw.Write((float)EndStation);
          bw.Write((float)StartStationOnMain);
          bw.Write((float)EndStationOnMain);
        }
      }
      catch (Exception ce)
      {
        throw new VesperException(String.Format(CultureInfo.InvariantCulture,
          Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer), ce, VesperExceptionReason.FileIO);
      }
    } // Write
    #endregion
  } // DumpCivil3DCorridorOffsetBaseline

  /// <summary>
  /// A chunked element that owns the dumped subassemblies, assemblies and corridors, and can also
  /// carry nested child elements.
  /// </summary>
  public class DumpCivil3DContainer : VesperElement
  {
    #region Fields
    private readonly List<DumpCivil3DCorridor> _corridors = new List<DumpCivil3DCorridor>();
    private readonly List<DumpCivil3DSubAssembly> _subAssemblies = new List<DumpCivil3DSubAssembly>();
    private readonly List<DumpCivil3DAssembly> _assemblies = new List<DumpCivil3DAssembly>();
    #endregion

    #region Properties
    public override VesperElementType ElementType { get { return VesperElementType.DumpCivil3DContainer; } }

    public override Int32 ElementVersion { get { return 1; } }

    public override bool AllowIndividualReading { get { return true; } }

    public override bool AllowSelection { get { return true; } }

    public string Filename { get; set; }

    public IList<DumpCivil3DCorridor> Corridors { get { return _corridors; } }

    public IList<DumpCivil3DSubAssembly> SubAssemblies { get { return _subAssemblies; } }

    public IList<DumpCivil3DAssembly> Assemblies { get { return _assemblies; } }
    #endregion

    #region Constructors
    public DumpCivil3DContainer()
    {
      Initialize();
    } // Constructor
    #endregion

    #region Private Functions
    private void Initialize()
    {
      // Only the filename has a default; the three lists are reset by Clear, not by Initialize.
      Filename = String.Empty;
    } // Initialize
    #endregion

    #region Public Functions
    public override void Read(BinaryReader br)
    {
      Read(br, true);
    } // Read

    public override void Read(BinaryReader br, bool doublePrecision)
    {
      try
      {
        // Like the site element, reading restarts at FilePosition, which Write sets to the
        // chunk-size position.
        br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
        VesperFormat.ReadChunkLength(br, doublePrecision);

        Filename = VesperFormat.ReadBinString(br);

        // The section order is subassemblies, assemblies, corridors, which differs from the field
        // declaration order; it must match Write.
        Int32 count = br.ReadInt32();
        // Items are appended without clearing first, so reading twice into one instance duplicates
        // every list.
        for (Int32 i = 0; i < count; i++)
        {
          DumpCivil3DSubAssembly subAssembly = new DumpCivil3DSubAssembly();
          subAssembly.Read(br, doublePrecision);
          _subAssemblies.Add(subAssembly);
        }

        count = br.ReadInt32();
        for (Int32 i = 0; i < count; i++)
        {
          DumpCivil3DAssembly assembly = new DumpCivil3DAssembly();
          assembly.Read(br, doublePrecision);
          _assemblies.Add(assembly);
        }

        count = br.ReadInt32();
        for (Int32 i = 0; i < count; i++)
        {
          DumpCivil3DCorridor corridor = new DumpCivil3DCorridor();
          corridor.Read(br, doublePrecision);
          _corridors.Add(corridor);
        }

        // Child elements are read in place after the corridors; they must already be present in
        // Elements in written order.
        for (Int32 i = 0; i < Elements.Count; i++)
        {
          Elements[i].Read(br, doublePrecision);
        }
      }
      catch (Exception ce)
      {
        throw new VesperException(String.Format(CultureInfo.InvariantCulture,
          Localizer.Get("ExceptionReadingElement"), ElementType), ce, VesperExceptionReason.FileIO);
      }

      // Set only when every section and child read without an exception.
      IsRead = true;
    } // Read

    public override void Write(BinaryWriter bw)
    {
      Write(bw, true);
    } // Write

    public override void Write(BinaryWriter bw, bool doublePrecision)
    {
      long chunkDataSizePosition = -1;

      try
      {
        chunkDataSizePosition = VesperFormat.WriteChunkHead(bw, doublePrecision);

        VesperFormat.WriteBinString(bw, Filename);

        bw.Write(_subAssemblies.Count);
        for (Int32 i = 0; i < _subAssemblies.Count; i++)
          _subAssemblies[i].Write(bw, doublePrecision);

        bw.Write(_assemblies.Count);
        for (Int32 i = 0; i < _assemblies.Count; i++)
          _assemblies[i].Write(bw, doublePrecision);

        bw.Write(_corridors.Count);
        for (Int32 i = 0; i < _corridors.Count; i++)
          _corridors[i].Write(bw, doublePrecision);

        for (Int32 i = 0; i < Elements.Count; i++)
          Elements[i].Write(bw, doublePrecision);

        // The patched length spans the filename, all three lists and every child element.
        VesperFormat.WriteChunkLength(bw, doublePrecision, chunkDataSizePosition);
      }
      catch (Exception ce)
      {
        throw new VesperException(String.Format(CultureInfo.InvariantCulture,
          Localizer.Get("ExceptionWritingElement"), ElementType), ce, VesperExceptionReason.FileIO);
      }

      IsWritten = true;
      // Keeps the chunk-size position so a later Read can seek back to this chunk.
      FilePosition = chunkDataSizePosition;
    } // Write

    public override void Clear(bool initialize, bool removeElements)
    {
      // Each item is cleared with the same initialize flag before its list is emptied, so nested
      // feature lines and collections are released too.
      for (Int32 i = 0; i < _corridors.Count; i++)
        _corridors[i].Clear(initialize);
      _corridors.Clear();
      for (Int32 i = 0; i < _subAssemblies.Count; i++)
        _subAssemblies[i].Clear(initialize);
      _subAssemblies.Clear();
      for (Int32 i = 0; i < _assemblies.Count; i++)
        _assemblies[i].Clear(initialize);
      _assemblies.Clear();

      // The base class decides with removeElements what happens to the child elements; after it
      // runs, the filename is reset when initialize is true.
      base.Clear(initialize, removeElements);

      if (initialize)
        Initialize();
    } // Clear

    public override string AsString()
    {
      System.Text.StringBuilder r = new System.Text.StringBuilder();

      r.Append(base.AsString());

      // Only the base text and a fixed placeholder line are returned; none of the corridor,
      // assembly or subassembly contents are listed.
      r.Append("Not available.\n");

      return r.ToString();
    } // AsString
    #endregion
  } // DumpCivil3DContainer

}
