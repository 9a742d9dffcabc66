/*
 * Holds a link name and a point number, and reads or writes them as one binary record through
 * VesperFormat string helpers and a 32-bit integer. Read and Write keep the same field order so a
 * written record reads back.
 */
using System;
using System.IO;
using System.Globalization;

namespace ObreRel.Data.Vesper
{
  public class DumpCivil3DCalculatedLinkPoint
  {
    public string Link { get; set; }
    public int Point { get; set; }

    public DumpCivil3DCalculatedLinkPoint()
    {
      Initialize();
    }

    private void Initialize()
    {
    }

    public void Clear(bool initialize)
    {
      if (initialize)
      {
        Initialize();
      }
    }

    public void Read(BinaryReader br)
    {
      Read(br, true);
    }

    public void Read(BinaryReader br, bool doublePrecision)
    {
      try
      {
        // The string comes first and the Int32 follows, so this must stay in step with Write.
        Link = VesperFormat.ReadBinString(br);
        Point = br.ReadInt32();
      }
      catch (Exception e)
      {
        // Any read failure, end of stream included, becomes a FileIO VesperException that keeps
        // the cause as its inner exception.
        throw new VesperException(string.Format(CultureInfo.InvariantCulture,
            Localizer.Get("ExceptionReadingElement"),
            VesperElementType.DumpCivil3DContainer), e, VesperExceptionReason.FileIO);
      }
    }

    public void Write(BinaryWriter bw)
    {
      Write(bw, true);
    }

    public void Write(BinaryWriter bw, bool doublePrecision)
    {
      try
      {
        // Fields are written in the order Read expects.
        VesperFormat.WriteBinString(bw, Link);
        bw.Write(Point);
      }
      catch (Exception e)
      {
        throw new VesperException(string.Format(CultureInfo.InvariantCulture,
            Localizer.Get("ExceptionWritingElement"),
            VesperElementType.DumpCivil3DContainer), e, VesperExceptionReason.FileIO);
      }
    }
  }
}
