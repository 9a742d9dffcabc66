/*
 * Holds a calculated point's corridor codes and two three-component vectors, and moves them to and
 * from a binary stream. Read and Write must keep the same layout: an Int32 code count, each code
 * as a VesperFormat binary string, then three interleaved pairs of baseline and subassembly
 * components. The pairs are doubles, or singles when doublePrecision is false. Any failure is
 * rethrown as a VesperException tagged with the DumpCivil3DContainer element type.
 */
using System;
using System.Collections.Generic;
using System.Globalization; // CultureInfo
using System.IO; // BinaryWriter

namespace ObreRel.Data.Vesper
{
  public class DumpCivil3DCalculatedPoint
  {
    #region Fields
    private readonly List<string> _corridorCodes = new List<string>();
    /// <summary>
    /// Fixed length of three; Read overwrites the components in place, and the property hands out
    /// this same array, so callers edit it directly.
    /// </summary>
    private readonly double[] _soeToBaseLine = new double[3];
    private readonly double[] _soeToSubAssembly = new double[3];
    #endregion

    #region Properties
    public IList<string> CorridorCodes { get { return _corridorCodes; } }
    public double[] SoeToBaseLine { get { return _soeToBaseLine; } }
    public double[] SoeToSubAssembly { get { return _soeToSubAssembly; } }
    #endregion

    #region Constructor
    public DumpCivil3DCalculatedPoint()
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
    public void Clear(bool initialize)
    {
      // Only the corridor codes are emptied; both vector arrays keep their last values.
      _corridorCodes.Clear();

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
        // Codes are appended to whatever the list already holds, so reusing an instance without
        // Clear first leaves both sets of codes in it.
        Int32 count = br.ReadInt32();
        for (Int32 i = 0; i < count; i++)
          _corridorCodes.Add(VesperFormat.ReadBinString(br));

        if (doublePrecision)
        {
          // Stream order is interleaved: baseline[0], subassembly[0], baseline[1], subassembly[1],
          // baseline[2], subassembly[2].
          for (Int32 i = 0; i < 3; i++)
          {
            _soeToBaseLine[i] = br.ReadDouble();
            _soeToSubAssembly[i] = br.ReadDouble();
          }
        }
        else
        {
          for (Int32 i = 0; i < 3; i++)
          {
            _soeToBaseLine[i] = br.ReadSingle();
            _soeToSubAssembly[i] = br.ReadSingle();
          }
        }
      }
      catch (Exception ce)
      {
        throw new VesperException(String.Format(CultureInfo.InvariantCulture,
          Localizer.Get("ExceptionReadingElement"), VesperElementType.DumpCivil3DContainer), ce, VesperExceptionReason.FileIO);
      }
    } // Read

    public void Write(BinaryWriter bw)
    {
      Write(bw, true);
    } // Write

    public void Write(BinaryWriter bw, bool doublePrecision)
    {
      try
      {
        bw.Write(_corridorCodes.Count);
        foreach (string code in _corridorCodes)
          VesperFormat.WriteBinString(bw, code);

        if (doublePrecision)
        {
          for (Int32 i = 0; i < 3; i++)
          {
            bw.Write(_soeToBaseLine[i]);
            bw.Write(_soeToSubAssembly[i]);
          }
        }
        else
        {
          for (Int32 i = 0; i < 3; i++)
          {
            // Narrowing to float loses precision on large coordinates: 1234567.891 is stored as
            // 1234567.875, and Read gives that value back.
            bw.Write((float)_soeToBaseLine[i]);
            bw.Write((float)_soeToSubAssembly[i]);
          }
        }
      }
      catch (Exception ce)
      {
        throw new VesperException(String.Format(CultureInfo.InvariantCulture,
          Localizer.Get("ExceptionWritingElement"), VesperElementType.DumpCivil3DContainer), ce, VesperExceptionReason.FileIO);
      }
    } // Write
    #endregion
  } // DumpCivil3DCalculatedPoint
}
