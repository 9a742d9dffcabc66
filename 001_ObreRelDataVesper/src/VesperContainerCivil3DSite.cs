/*
 * Represents a site element with four string attributes and nested child elements, stored as one
 * length-prefixed chunk. Write emits the chunk head, the four strings, then each child, and then
 * back-patches the chunk length at the position that WriteChunkHead returned. That position
 * becomes FilePosition. Read seeks back to FilePosition, skips the length, reads the strings in
 * the same order, and has each existing child read itself. The Elements list must therefore
 * already hold the children in written order. Errors are rethrown as VesperException with this
 * element's type.
 */
using System;
using System.Globalization; // CultureInfo
using System.IO;

namespace ObreRel.Data.Vesper
{
  public class VesperContainerCivil3DSite : VesperElement
  {
    #region Properties
    public override VesperElementType ElementType { get { return VesperElementType.ContainerCivil3DSite; } }

    public override Int32 ElementVersion { get { return 1; } }

    public override bool AllowIndividualReading { get { return true; } }

    public override bool AllowSelection { get { return false; } }

    public string Handle { get; set; }

    public string Description { get; set; }

    public string LayerName { get; set; }

    public string Name { get; set; }
    #endregion

    #region Constructors
    public VesperContainerCivil3DSite()
    {
      Initialize();
    } // Constructor

    /// <summary>
    /// Initialize runs first, so the four values are empty until assigned; a null argument replaces
    /// the empty default with null.
    /// </summary>
    public VesperContainerCivil3DSite(string handle, string description, string layerName, string name)
    {
      Initialize();
      Handle = handle;
      Description = description;
      LayerName = layerName;
      Name = name;
    } // Constructor
    #endregion

    #region Private Functions
    private void Initialize()
    {
      Handle = String.Empty;
      Description = String.Empty;
      LayerName = String.Empty;
      Name = String.Empty;
    } // Initialize
    #endregion

    #region Read/Write Functions
    public override void Read(BinaryReader br)
    {
      Read(br, true);
    } // Read

    public override void Read(BinaryReader br, bool doublePrecision)
    {
      try
      {
        // Reading starts from the stored FilePosition and not from the current stream position, so
        // FilePosition must point at the chunk-size field before this is called.
        br.BaseStream.Seek(FilePosition, SeekOrigin.Begin);
        // The length value is discarded; the call only moves the stream past it to the first
        // string.
        VesperFormat.ReadChunkLength(br, doublePrecision);
        Handle = VesperFormat.ReadBinString(br);
        Description = VesperFormat.ReadBinString(br);
        LayerName = VesperFormat.ReadBinString(br);
        Name = VesperFormat.ReadBinString(br);

        // Children are not created here: only the elements already in Elements are filled, each
        // continuing from where the previous read stopped.
        for (int i = 0; i < Elements.Count; i++)
        {
          Elements[i].Read(br, doublePrecision);
        }
      }
      catch (Exception ce)
      {
        throw new VesperException(String.Format(CultureInfo.InvariantCulture,
          Localizer.Get("ExceptionReadingElement"), ElementType), ce, VesperExceptionReason.FileIO);
      }

      // Set only after the whole chunk and every child were read; on an exception the flag keeps
      // its earlier value.
      IsRead = true;
    } // Read

    public override void Write(BinaryWriter bw)
    {
      Write(bw, true);
    } // Write

    public override void Write(BinaryWriter bw, bool doublePrecision)
    {
      // Stays -1 only if WriteChunkHead itself throws, and in that case the exception leaves
      // before FilePosition is assigned.
      long chunkDataSizePosition = -1;

      try
      {
        chunkDataSizePosition = VesperFormat.WriteChunkHead(bw, doublePrecision);
        VesperFormat.WriteBinString(bw, Handle);
        VesperFormat.WriteBinString(bw, Description);
        VesperFormat.WriteBinString(bw, LayerName);
        VesperFormat.WriteBinString(bw, Name);

        for (int i = 0; i < Elements.Count; i++)
        {
          Elements[i].Write(bw, doublePrecision);
        }

        // Back-patching happens after the children, so the recorded length covers them as well as
        // the four strings.
        VesperFormat.WriteChunkLength(bw, doublePrecision, chunkDataSizePosition);
      }
      catch (Exception ce)
      {
        throw new VesperException(String.Format(CultureInfo.InvariantCulture,
          Localizer.Get("ExceptionWritingElement"), ElementType), ce, VesperExceptionReason.FileIO);
      }

      IsWritten = true;
      // Storing the chunk-size position here is what lets a later Read seek straight back to this
      // chunk.
      FilePosition = chunkDataSizePosition;
    } // Write
    #endregion

    #region Public Functions
    public override void Clear(bool initialize, bool removeElements)
    {
      // The base class is cleared first, then the four strings are reset to empty only when
      // initialize is true.
      base.Clear(initialize, removeElements);

      if (initialize)
        Initialize();
    } // Clear

    public override string AsString()
    {
      System.Text.StringBuilder r = new System.Text.StringBuilder();

      r.Append(base.AsString());

      // Lines end with a bare "\n" whatever the platform, appended after the base class text.
      r.AppendFormat("Handle : {0}\n", Handle);
      r.AppendFormat("Description : {0}\n", Description);
      r.AppendFormat("Layer Name : {0}\n", LayerName);
      r.AppendFormat("Name : {0}\n", Name);

      return r.ToString();
    } // AsString
    #endregion
  } // VesperContainerCivil3DSite
}
