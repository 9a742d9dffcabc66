/*
 * Round-trips a synthetic SQLite image through SqLiteCompressStream, which works in either
 * direction: data is pulled out with Read or pushed in with Write. Database builds the image.
 * ReadAll and WriteInChunks drive the two directions with sizes that split pages. CompressByRead
 * and DecompressByWrite pair them, so a test can pack one way and unpack the other. The tests
 * check that both directions give the same bytes, that a plain database passes through
 * decompression, and which InvalidDataException message each kind of bad input gives.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text;
using Autodesk.UUDM.Embedded;
using Xunit;

public class SqLiteCompressStreamTests
{
    const int PageSize = 1024;

    // A database image of four 1024-byte pages: the header page, a page without zero runs, one with
    // long data around a zero run, and one with several runs.
    static byte[] Database()
    {
        // Bytes left at zero make up the zero runs, and page 1, the header page, stays mostly
        // zero.
        var db = new byte[4 * PageSize];
        Encoding.ASCII.GetBytes("SQLite format 3\0").CopyTo(db, 0);
        // Offset 16 holds the page size big-endian, so 0x04,0x00 gives 1024;
        // BadInputIsRejectedWithItsReason sets byte 16 to 0x01 to get 256.
        db[16] = 0x04; db[17] = 0x00;
        // In the SQLite header layout, the big-endian page count at offset 28 ends in 4, matching
        // the four pages, and the change counter at 24 and the version-valid-for number at 92
        // agree at 7.
        db[27] = 7; db[31] = 4; db[95] = 7;
        // A fixed seed gives the same image, and so the same packed bytes, on every run.
        var random = new Random(1);
        Fill(random, db, PageSize, PageSize);
        // Page 3 is random in bytes 0 to 299 and 700 to 1023, which leaves a 400-byte zero run
        // between them.
        Fill(random, db, 2 * PageSize, 300);
        Fill(random, db, 2 * PageSize + 700, 324);
        // Page 4 gets 40 random bytes at each 128-byte step, eight times, which leaves 88-byte
        // zero runs.
        for (int start = 3 * PageSize; start < db.Length; start += 128)
            Fill(random, db, start, 40);
        return db;
    }

    static void Fill(Random random, byte[] data, int offset, int count)
    {
        // Next(1, 256) yields 1 to 255, so a filled byte is never zero and only untouched bytes
        // form runs.
        for (int i = offset; i < offset + count; i++)
            data[i] = (byte)random.Next(1, 256);
    }

    static byte[] ReadAll(Stream s)
    {
        var output = new MemoryStream();
        // 700 is not a multiple of 1024, so reads end mid-page and the stream has to carry partial
        // pages across calls.
        var buffer = new byte[700];
        int n;
        while ((n = s.Read(buffer, 0, buffer.Length)) > 0)
            output.Write(buffer, 0, n);
        return output.ToArray();
    }

    static void WriteInChunks(Stream s, byte[] data, int chunk)
    {
        // The last call writes the remainder: 4096 bytes in chunks of 333 are twelve full writes
        // and one of 100.
        for (int i = 0; i < data.Length; i += chunk)
            s.Write(data, i, Math.Min(chunk, data.Length - i));
    }

    static byte[] CompressByRead(byte[] db, SqLiteCompressStream.CompressionAlgorithm? algorithm = null)
    {
        using (var z = new SqLiteCompressStream(new MemoryStream(db), false, CompressionMode.Compress))
        {
            // Left null, the stream keeps its default algorithm, whose id byte the first test
            // reads as 1.
            if (algorithm != null)
                z.Algorithm = algorithm;
            return ReadAll(z);
        }
    }

    static byte[] DecompressByWrite(byte[] data, int chunk)
    {
        var output = new MemoryStream();
        // Passing true keeps output open, and its bytes are taken only after z is disposed, which
        // ends the write.
        using (var z = new SqLiteCompressStream(output, true, CompressionMode.Decompress))
            WriteInChunks(z, data, chunk);
        return output.ToArray();
    }

    [Fact]
    public void CompressedByReadingComesBackByWriting()
    {
        var db = Database();
        var progress = new List<long[]>();
        byte[] packed;
        using (var z = new SqLiteCompressStream(new MemoryStream(db), false, CompressionMode.Compress))
        {
            // Each report gives a position and the source length; the last must be 4096 of 4096,
            // the whole image.
            z.DataProcessed += (position, length) => progress.Add(new[] { position, length });
            packed = ReadAll(z);
        }
        // The header is four magic bytes, the algorithm id at byte 4 and two more bytes: seven in
        // all, as the NotCompressed length confirms.
        Assert.Equal("CSLT", Encoding.ASCII.GetString(packed, 0, 4));
        Assert.Equal(new byte[] { 1, 0x88, 0x00 }, new[] { packed[4], packed[5], packed[6] });
        // The zero runs must save more than 1500 of the 4096 bytes.
        Assert.True(packed.Length < db.Length - 1500);
        Assert.Equal(new long[] { 4096, 4096 }, progress[progress.Count - 1]);

        Assert.Equal(db, DecompressByWrite(packed, 333));
    }

    [Fact]
    public void CompressedByWritingComesBackByReading()
    {
        var db = Database();
        // A small odd chunk and a single whole write must both give exactly the bytes that reading
        // gives.
        foreach (int chunk in new[] { 37, db.Length })
        {
            var packed = new MemoryStream();
            using (var z = new SqLiteCompressStream(packed, true, CompressionMode.Compress))
                WriteInChunks(z, db, chunk);
            Assert.Equal(CompressByRead(db), packed.ToArray());

            using (var z = new SqLiteCompressStream(new MemoryStream(packed.ToArray()), false, CompressionMode.Decompress))
                Assert.Equal(db, ReadAll(z));
        }
    }

    [Fact]
    public void NotCompressedAlgorithmStoresThePagesAsTheyAre()
    {
        var db = Database();
        var packed = CompressByRead(db, SqLiteCompressStream.CompressionAlgorithm.NotCompressed);
        // Stored pages add only the seven-byte header, and byte 4 is 0 for this algorithm.
        Assert.Equal(7 + db.Length, packed.Length);
        Assert.Equal(0, packed[4]);
        Assert.Equal(db, DecompressByWrite(packed, 500));
    }

    [Fact]
    public void APlainDatabasePassesThroughDecompression()
    {
        var db = Database();
        // Without the CSLT header, decompression passes the input through unchanged, whether it is
        // written or read.
        Assert.Equal(db, DecompressByWrite(db, 10));
        using (var z = new SqLiteCompressStream(new MemoryStream(db), false, CompressionMode.Decompress))
            Assert.Equal(db, ReadAll(z));
    }

    static string Failure(Action action)
    {
        return Assert.Throws<InvalidDataException>(action).Message;
    }

    [Fact]
    public void BadInputIsRejectedWithItsReason()
    {
        var notDb = new byte[2 * PageSize];
        // An all-zero image lacks the SQLite signature when compressing and the CSLT magic when
        // decompressing.
        Assert.Equal("DataNotSqliteDatabase", Failure(() => CompressByRead(notDb)));
        Assert.Equal("DataNotCompressedSqliteDatabase", Failure(() => DecompressByWrite(notDb, 100)));

        var badPageSize = Database();
        badPageSize[16] = 0x01;
        Assert.Equal("InvalidPageSize 256", Failure(() => CompressByRead(badPageSize)));

        var packed = CompressByRead(Database());
        var badAlgorithm = (byte[])packed.Clone();
        // Byte 4 is the algorithm id, and 9 matches no algorithm.
        badAlgorithm[4] = 9;
        // The write path formats no value into the message.
        Assert.StartsWith("UnknownAlgorithm", Failure(() => DecompressByWrite(badAlgorithm, 100)));

        var badBlock = (byte[])packed.Clone();
        // Byte 7, the first after the seven-byte header, is a block type, and 8 is refused.
        badBlock[7] = 8;
        Assert.Equal("UnknownBlockType 8", Failure(() => DecompressByWrite(badBlock, 100)));

        // Dropping the last five bytes must fail on both the write path and the read path.
        var truncated = new byte[packed.Length - 5];
        Array.Copy(packed, truncated, truncated.Length);
        Assert.Equal("UnexpectedEndOfStream", Failure(() => DecompressByWrite(truncated, 100)));
        Assert.Equal("UnexpectedEndOfStream", Failure(() => ReadAll(new SqLiteCompressStream(new MemoryStream(truncated), false, CompressionMode.Decompress))));
    }

    [Fact]
    public void DirectionAndStateAreEnforced()
    {
        Assert.Throws<ArgumentNullException>(() => new SqLiteCompressStream(null, false, CompressionMode.Compress));
        // Algorithm can be set only when compressing.
        Assert.Throws<InvalidOperationException>(() =>
            new SqLiteCompressStream(new MemoryStream(), false, CompressionMode.Decompress).Algorithm = SqLiteCompressStream.CompressionAlgorithm.NotCompressed);

        var inner = new MemoryStream(Database());
        var z = new SqLiteCompressStream(inner, true, CompressionMode.Compress);
        // The first Read fixes the direction, so writing and changing the algorithm are refused
        // from then on.
        z.Read(new byte[10], 0, 10);
        Assert.False(z.CanWrite);
        Assert.Throws<InvalidOperationException>(() => z.Algorithm = SqLiteCompressStream.CompressionAlgorithm.NotCompressed);
        Assert.Throws<NotSupportedException>(() => z.Write(new byte[10], 0, 10));
        z.Close();
        Assert.Throws<ObjectDisposedException>(() => z.Read(new byte[10], 0, 10));
        // Because leaveOpen was true, the inner stream stays readable after Close.
        Assert.True(inner.CanRead);
    }
}
