/*
 * Checks RealDWGFileWriter and RealDWGFileReader, which keep named binary payloads in a drawing's
 * UUDMDICTIONARY and read them back by key. Each test gets its own temporary folder, which Dispose
 * deletes, and writes through a writer in a using block. The drawing is read only after that block
 * ends, and a reader opened while a writer holds the file throws. The record test opens the
 * drawing directly with Database to see how a large payload is split.
 */
using System;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.UUDM.Embedded;
using Autodesk.UUDM.Embedded.Schema;
using Autodesk.UUDM.RealDWGEmbedded;
using Xunit;

// Payloads go into the UUDMDICTIONARY of a drawing saved by the CadHost stand-in's database.
public class EmbeddedDrawingTests : IDisposable
{
    const int MiB = 1048576;
    readonly string folder = Path.Combine(Path.GetTempPath(), "uudm-" + Guid.NewGuid().ToString("N"));
    readonly string drawing;
    /// <summary>
    /// A fixed seed gives the same bytes on every run. Large is 9 MiB plus 5 bytes, so it cannot
    /// fit in one 8 MiB record.
    /// </summary>
    static readonly byte[] Small = Bytes(1000, 1);
    static readonly byte[] Large = Bytes(9 * MiB + 5, 2);

    public EmbeddedDrawingTests()
    {
        Directory.CreateDirectory(folder);
        drawing = Path.Combine(folder, "embedded.dwg");
    }

    public void Dispose() { Directory.Delete(folder, true); }

    static byte[] Bytes(int length, int seed)
    {
        var bytes = new byte[length];
        new Random(seed).NextBytes(bytes);
        return bytes;
    }

    /// <summary>
    /// The stream's contents are returned even when the status is not Success, so tests can check
    /// the payload of a failed read too.
    /// </summary>
    static ReadStatus Read(string drawing, string key, out byte[] payload)
    {
        using (var reader = new RealDWGFileReader(drawing))
        using (var stream = new MemoryStream())
        {
            ReadStatus status = reader.Read(key, stream);
            payload = stream.ToArray();
            return status;
        }
    }

    [Fact]
    public void PayloadsAndMetadataWrittenAreReadBackFromTheSavedDrawing()
    {
        using (var writer = new RealDWGFileWriter(drawing))
        {
            writer.Write("small", new MemoryStream(Small));
            writer.Write("large", new MemoryStream(Large));
            writer.WriteEmbeddedSchema(new EmbeddedDrawingFiles());
        }

        using (var reader = new RealDWGFileReader(drawing))
        {
            // The metadata written by WriteEmbeddedSchema shows up as the UUDMMETADATA key beside
            // the payload keys.
            Assert.Equal(new[] { "large", "small", "UUDMMETADATA" }, reader.ReadAllKeys());
            Assert.NotNull(reader.ReadEmbeddedSchema());
            string copy = Path.Combine(folder, "small.bin");
            Assert.Equal(ReadStatus.Success, reader.Read("small", copy));
            Assert.Equal(Small, File.ReadAllBytes(copy));
        }
        byte[] large;
        Assert.Equal(ReadStatus.Success, Read(drawing, "large", out large));
        Assert.True(Large.SequenceEqual(large));
    }

    [Fact]
    public void APayloadOver8MiBIsStoredAsNumberedRecordsOfAtMost8MiB()
    {
        using (var writer = new RealDWGFileWriter(drawing))
            writer.Write("large", new MemoryStream(Large));

        using (var db = new Database(false, true))
        {
            db.ReadDwgFile(drawing, FileShare.Read, false, null);
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                var named = (DBDictionary)tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead);
                var uudm = (DBDictionary)tr.GetObject(named.GetAt("UUDMDICTIONARY"), OpenMode.ForRead);
                var records = (DBDictionary)tr.GetObject(uudm.GetAt("large"), OpenMode.ForRead);
                // A record's size is the sum of every byte array in its Xrecord data, because one
                // record can hold several typed values.
                Func<string, int> length = key => ((Xrecord)tr.GetObject(records.GetAt(key), OpenMode.ForRead)).Data
                    .Cast<TypedValue>().Sum(v => ((byte[])v.Value).Length);
                // 9 MiB + 5 splits into record "0" of 8 MiB and record "1" of 1 MiB + 5, with no
                // third record.
                Assert.Equal(8 * MiB, length("0"));
                Assert.Equal(MiB + 5, length("1"));
                Assert.False(records.Contains("2"));
            }
        }
    }

    [Fact]
    public void ReadStatusesTellADrawingWithoutPayloadsFromAMissingKey()
    {
        byte[] payload;
        using (new RealDWGFileWriter(drawing)) { }
        // A writer that wrote nothing leaves no payloads, and the read reports FileNotExisting,
        // not a missing key.
        Assert.Equal(ReadStatus.FileNotExisting, Read(drawing, "a", out payload));
        using (var reader = new RealDWGFileReader(drawing))
            Assert.Null(reader.ReadEmbeddedSchema());

        using (var writer = new RealDWGFileWriter(drawing))
            writer.Write("a", new MemoryStream(Small));
        // Once a payload exists, an unknown key reports ObjectNotExisting and yields no bytes.
        Assert.Equal(ReadStatus.ObjectNotExisting, Read(drawing, "b", out payload));
        Assert.Empty(payload);
    }

    [Fact]
    public void WritingAKeyAgainReplacesItAndDeleteAndDropRemovePayloads()
    {
        byte[] payload;
        string file = Path.Combine(folder, "small.bin");
        File.WriteAllBytes(file, Small);
        using (var writer = new RealDWGFileWriter(drawing))
        {
            writer.Write("a", new MemoryStream(Large));
            // The second write of "a" replaces the 9 MiB payload with the small file's bytes.
            writer.Write("a", file);
            writer.Write("b", file);
        }
        Assert.Equal(ReadStatus.Success, Read(drawing, "a", out payload));
        Assert.Equal(Small, payload);
        // A drawing under 1 MiB shows that the large payload's records were removed, not left
        // behind.
        Assert.True(new FileInfo(drawing).Length < MiB);

        using (var writer = new RealDWGFileWriter(drawing))
            writer.Delete("a");
        Assert.Equal(ReadStatus.ObjectNotExisting, Read(drawing, "a", out payload));
        Assert.Equal(ReadStatus.Success, Read(drawing, "b", out payload));

        using (var writer = new RealDWGFileWriter(drawing))
            writer.Drop();
        // After Drop, even "b" reads as FileNotExisting, the same as a drawing never given
        // payloads.
        Assert.Equal(ReadStatus.FileNotExisting, Read(drawing, "b", out payload));
    }

    [Fact]
    public void ADrawingOpenForWritingCannotBeOpenedForReading()
    {
        // The writer still holds the drawing here, so opening a reader must fail.
        using (new RealDWGFileWriter(drawing))
            Assert.Throws<UnauthorizedAccessException>(() => new RealDWGFileReader(drawing));
    }
}
