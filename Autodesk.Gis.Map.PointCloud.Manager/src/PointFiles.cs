// The point-cloud engine the manager drives (its importer, merger, exporter, copier, point
// deleter and grid creator) is outside code that is not here: these are plain working
// replacements. Points are read from text files (x y z [intensity [class]], by blanks or commas)
// and LAS files (point formats 0-5); the index file (.isd) they write is a text file whose first
// line is "ISD <EPSG code>" and whose lines are "x y z intensity class".
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace Autodesk.AutoCAD.Utilities.PointCloud
{
    public enum ErrCode
    {
        NoError = 0, SUCCESS = 0,
        ERROR = 1,
        Unknown,
        LargeData,
        UnknownFileType,
        CoordSysReprojectFail,
        CoordSysAssignFail,
        DiskSpaceTooSmall,
        FileDataSelectorInvalid,
        FileNotClosed,
        FileNotCreated,
        FileNotFound,
        FileNotOpened,
        FileNotWritten,
        FileWrongFormat,
        ThreadTerminated,
        TIFFSizeLimitExceeded,
    }

    internal struct PointRecord
    {
        public double X, Y, Z, Intensity;
        public int Class;

        public string Save()
        {
            return string.Format(CultureInfo.InvariantCulture, "{0:R} {1:R} {2:R} {3:R} {4}", X, Y, Z, Intensity, Class);
        }
    }

    internal static class PointFile
    {
        private static readonly char[] Separators = { ' ', '\t', ',', ';' };

        public static bool IsIndex(string file) { return string.Equals(Path.GetExtension(file), ".isd", StringComparison.OrdinalIgnoreCase); }
        public static bool IsLas(string file) { return string.Equals(Path.GetExtension(file), ".las", StringComparison.OrdinalIgnoreCase); }

        /// <summary>The EPSG code an index file carries (0 for any other file).</summary>
        public static ushort Epsg(string file)
        {
            if (!IsIndex(file) || !File.Exists(file)) return 0;
            using (var r = new StreamReader(file))
            {
                string[] head = (r.ReadLine() ?? "").Split(' ');
                ushort code;
                return head.Length > 1 && head[0] == "ISD" && ushort.TryParse(head[1], out code) ? code : (ushort)0;
            }
        }

        public static List<PointRecord> Read(string file)
        {
            if (!File.Exists(file)) throw new FileNotFoundException(file);
            return IsLas(file) ? ReadLas(file) : ReadText(file);
        }

        private static List<PointRecord> ReadText(string file)
        {
            var points = new List<PointRecord>();
            bool index = IsIndex(file);
            foreach (string line in File.ReadLines(file))
            {
                if (index && line.StartsWith("ISD", StringComparison.Ordinal)) continue;
                string[] f = line.Split(Separators, StringSplitOptions.RemoveEmptyEntries);
                if (f.Length < 3) continue;
                double x, y, z, i = 0;
                int c = 0;
                if (!Num(f[0], out x) || !Num(f[1], out y) || !Num(f[2], out z))
                    throw new FormatException(line);
                if (f.Length > 3) Num(f[3], out i);
                if (f.Length > 4) int.TryParse(f[4], NumberStyles.Integer, CultureInfo.InvariantCulture, out c);
                points.Add(new PointRecord { X = x, Y = y, Z = z, Intensity = i, Class = c });
            }
            return points;
        }

        private static bool Num(string s, out double d) { return double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d); }

        private static List<PointRecord> ReadLas(string file)
        {
            var points = new List<PointRecord>();
            using (var r = new BinaryReader(File.OpenRead(file)))
            {
                if (new string(r.ReadChars(4)) != "LASF") throw new FormatException(file);
                r.BaseStream.Position = 96; uint offset = r.ReadUInt32();
                r.BaseStream.Position = 105; ushort length = r.ReadUInt16(); uint count = r.ReadUInt32();
                r.BaseStream.Position = 131;
                double sx = r.ReadDouble(), sy = r.ReadDouble(), sz = r.ReadDouble();
                double ox = r.ReadDouble(), oy = r.ReadDouble(), oz = r.ReadDouble();
                for (uint n = 0; n < count; n++)
                {
                    r.BaseStream.Position = offset + (long)n * length;
                    int x = r.ReadInt32(), y = r.ReadInt32(), z = r.ReadInt32();
                    ushort intensity = r.ReadUInt16();
                    r.ReadByte();
                    byte cls = r.ReadByte();
                    points.Add(new PointRecord { X = x * sx + ox, Y = y * sy + oy, Z = z * sz + oz, Intensity = intensity, Class = cls & 31 });
                }
            }
            return points;
        }

        public static void WriteIndex(string file, ushort epsg, IEnumerable<PointRecord> points)
        {
            using (var w = new StreamWriter(file))
            {
                w.WriteLine("ISD " + epsg);
                foreach (PointRecord p in points) w.WriteLine(p.Save());
            }
        }

        /// <summary>Runs one step of work and turns its failure into the code the callers check.</summary>
        public static ErrCode Run(Action work)
        {
            try { work(); return ErrCode.NoError; }
            catch (FileNotFoundException) { return ErrCode.FileNotFound; }
            catch (DirectoryNotFoundException) { return ErrCode.FileNotFound; }
            catch (FormatException) { return ErrCode.FileWrongFormat; }
            catch (IOException) { return ErrCode.FileNotWritten; }
            catch (UnauthorizedAccessException) { return ErrCode.FileNotCreated; }
            catch (NotSupportedException) { return ErrCode.CoordSysReprojectFail; }
        }
    }

    /// <summary>
    /// One job of the engine. The work is done when it is started (the "background" flag the
    /// callers pass is accepted and the job has finished when the call returns).
    /// </summary>
    public abstract class PointCloudJob
    {
        private ErrCode result = ErrCode.ERROR;
        private bool finished;
        private bool canceled;

        protected ErrCode Start(Action work)
        {
            result = canceled ? ErrCode.ThreadTerminated : PointFile.Run(work);
            finished = true;
            return result;
        }

        public bool Finished() { return finished || canceled; }
        public void Cancel() { canceled = true; }
        public ErrCode Result() { return result; }
        public double Progress() { return finished ? 100.0 : 0.0; }
    }

    /// <summary>Reads a point file into an index file with the EPSG code given.</summary>
    public class FileImporter : PointCloudJob
    {
        private string source, output, epsg;

        public void Init(string sourceFile, string outputFile, object dataSelector, string epsgCode)
        {
            source = sourceFile; output = outputFile; epsg = epsgCode;
        }

        public ErrCode Import(bool background)
        {
            return Start(() =>
            {
                ushort code;
                ushort.TryParse(epsg, out code);
                PointFile.WriteIndex(output, code, PointFile.Read(source));
            });
        }
    }

    /// <summary>Merges the files added into one index file.</summary>
    public class FileMerger : PointCloudJob
    {
        private readonly List<string> files = new List<string>();
        private ushort epsg;

        public void AddFile(string file) { files.Add(file); }
        public void SetEPSGCode(ushort code) { epsg = code; }

        public ErrCode MergeFiles(string output, bool background)
        {
            return Start(() =>
            {
                var all = new List<PointRecord>();
                foreach (string f in files) all.AddRange(PointFile.Read(f));
                PointFile.WriteIndex(output, epsg != 0 ? epsg : (files.Count > 0 ? PointFile.Epsg(files[0]) : (ushort)0), all);
            });
        }
    }

    public class FileCopier : PointCloudJob
    {
        private readonly string source, output;

        public FileCopier(string sourceFile, string outputFile) { source = sourceFile; output = outputFile; }

        public ErrCode Copy(bool background) { return Start(() => File.Copy(source, output, true)); }
    }

    /// <summary>Removes from an index file the points outside the filter (inside it, when asked).</summary>
    public class PointDeleter : PointCloudJob
    {
        private readonly string file;
        private readonly List<SelectionDef> filter;
        private readonly bool deleteInside;

        public PointDeleter(string indexFile, List<SelectionDef> filter, bool deleteInside)
        {
            file = indexFile; this.filter = filter; this.deleteInside = deleteInside;
        }

        public ErrCode Delete(bool background)
        {
            return Start(() =>
            {
                ushort epsg = PointFile.Epsg(file);
                List<PointRecord> kept = PointFile.Read(file).FindAll(p => SelectionDef.All(filter, p) != deleteInside);
                PointFile.WriteIndex(file, epsg, kept);
            });
        }
    }

    /// <summary>Writes the points of an index file out as a text point file.</summary>
    public class FileExporter : PointCloudJob
    {
        private string source, output;

        public void Init(string indexFile, string outputFile, object dataSelector) { source = indexFile; output = outputFile; }

        public ErrCode Export(bool background)
        {
            return Start(() =>
            {
                List<PointRecord> points = PointFile.Read(source);
                using (var w = new StreamWriter(output))
                    foreach (PointRecord p in points) w.WriteLine(p.Save());
            });
        }
    }

    /// <summary>Deletes an index file and the files the engine keeps beside it.</summary>
    public class IndexFileDeleter
    {
        private readonly string file;

        public IndexFileDeleter(string indexFile) { file = indexFile; }

        public bool Delete()
        {
            if (string.IsNullOrEmpty(file) || !File.Exists(file)) return false;
            File.Delete(file);
            return true;
        }
    }

    /// <summary>What an index file holds: its EPSG code and its elevation and intensity ranges.</summary>
    public class ISDFileInfo
    {
        public ISDFileInfo(string file)
        {
            try
            {
                List<PointRecord> points = PointFile.Read(file);
                EPSG = PointFile.Epsg(file);
                Valid = true;
                foreach (PointRecord p in points)
                {
                    ZMin = Math.Min(ZMin, p.Z); ZMax = Math.Max(ZMax, p.Z);
                    IntensityMin = Math.Min(IntensityMin, p.Intensity); IntensityMax = Math.Max(IntensityMax, p.Intensity);
                }
                if (points.Count == 0) ZMin = ZMax = IntensityMin = IntensityMax = 0;
            }
            catch (Exception e) when (e is IOException || e is FormatException)
            {
                Valid = false;
            }
        }

        public bool Valid { get; private set; }
        public ushort EPSG { get; private set; }
        public double ZMin { get; private set; } = double.MaxValue;
        public double ZMax { get; private set; } = double.MinValue;
        public double IntensityMin { get; private set; } = double.MaxValue;
        public double IntensityMax { get; private set; } = double.MinValue;
    }

    /// <summary>The same for a LAS file (its EPSG code is not read: 0).</summary>
    public class LASFileInfo : ISDFileInfo
    {
        public LASFileInfo(string file) : base(file) { }
    }
}
