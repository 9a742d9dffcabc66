/*
 * Wraps another stream to convert between a SQLite database file and a page-based compressed form.
 * The compressed form starts with the four bytes CSLT, a variable-length algorithm number and a
 * variable-length page size, then holds one record per page. The constructor's mode picks
 * compressing or decompressing, and the first Read or Write fixes the direction, which gives four
 * flows: pull compressed bytes from a raw database, push a raw database in and get compressed
 * bytes out, pull a raw database from compressed input, or push compressed input in and get raw
 * pages out. Decompression also accepts a plain SQLite file and passes it through unchanged. All
 * flows share pageBuffer, position and memoryStream as working state, read the SQLite header for
 * the page size and expected length, and raise DataProcessed as raw data is handled. Close
 * finishes buffered decompress-write data and marks the object closed.
 */
using System.Diagnostics.CodeAnalysis;

namespace Autodesk.UUDM.Embedded {
    /// <summary>
    /// Not seekable and has no length. The direction and header state are never reset, so each pass
    /// over a database needs a new instance.
    /// </summary>
    public class SqLiteCompressStream : System.IO.Stream {
        /// <summary>
        /// Stored in the compressed header as a variable-length integer; both values are below 128,
        /// so each takes a single byte.
        /// </summary>
        public enum CompressionAlgorithm : byte {
              /// <summary>
              /// Each page is stored as its raw bytes, with no per-page record framing.
              /// </summary>
              NotCompressed = 0,
              /// <summary>
              /// Each page is stored as one record that drops runs of 32 or more zero bytes; see
              /// RemoveZerosFromPage.
              /// </summary>
              RemoveZeros   = 1,
        }

        /// <summary>
        /// Raised after each page, or after each pass-through write, with the raw database bytes
        /// handled so far and the expected total taken from the header.
        /// </summary>
        public event Progress DataProcessed;

        /// <summary>
        /// dbLength is -1 when the header's change counter and version-valid-for number differ, and
        /// also during pass-through decompress writes until 100 header bytes have arrived.
        /// </summary>
        public delegate void Progress(long dbPosition, long dbLength);


        /// <summary>
        /// Only Compress and Decompress are accepted. The read or write direction is not chosen
        /// here but on the first Read or Write. With leaveOpen false, Close also closes the inner
        /// stream.
        /// </summary>
        public SqLiteCompressStream(System.IO.Stream stream, bool leaveOpen, System.IO.Compression.CompressionMode mode) {
            if (object.ReferenceEquals(null, stream))
                throw new System.ArgumentNullException("stream");
            this.stream = stream;
            this.leaveOpen = leaveOpen;
            switch (mode) {
                case System.IO.Compression.CompressionMode.Compress:
                case System.IO.Compression.CompressionMode.Decompress:
                    this.mode = mode;
                    break;
                default:
                    throw new System.ArgumentOutOfRangeException("mode");
            }
        }

        /// <summary>
        /// CSLT takes 4 bytes and each of the two variable-length integers takes at most 9, so 4 +
        /// 9 + 9 = 22 is enough to parse any compressed header. A plain SQLite file needs only its
        /// 16 magic bytes plus 2 page-size bytes, 18 in all, which also fits in 22.
        /// </summary>
        private const int NeededHeaderSize = 22;
        /// <summary>
        /// Size of the SQLite file header; AnalyzeHeader reads offsets up to 95 within it.
        /// </summary>
        private const int SqLiteHeaderSize = 100;
        private const int MaxOverheadPerZeroRemovedBlock = 1;

        /// <summary>
        /// In Decompress mode the getter reports the algorithm found in the input once reading or
        /// writing has parsed its header.
        /// </summary>
        public CompressionAlgorithm? Algorithm {
            get { return this.algorithm; }

            // Can be set only in Compress mode and only before the first Read or Write allocates
            // pageBuffer. Null leaves the choice open, and RemoveZeros is then picked at first
            // use.
            set {
                if (this.mode != System.IO.Compression.CompressionMode.Compress || !object.ReferenceEquals(null, this.pageBuffer))
                    throw new System.InvalidOperationException();
                if (value != null && !System.Enum.IsDefined(typeof(CompressionAlgorithm), value))
                    throw new System.ArgumentOutOfRangeException("value");
                this.algorithm = value;
            }
        }

        /// <summary>
        /// True before the first call, and afterwards only if that first call was Read.
        /// </summary>
        public override bool CanRead {
            get {
                return this.read == null || this.read.Value;
            }
        }

        public override bool CanSeek {
            get {
                return false;
            }
        }

        /// <summary>
        /// True before the first call, and afterwards only if that first call was Write.
        /// </summary>
        public override bool CanWrite {
            get {
                return this.read == null || !this.read.Value;
            }
        }

        /// <summary>
        /// Only the inner stream is flushed. Bytes still held in pageBuffer or memoryStream are not
        /// written by this call.
        /// </summary>
        public override void Flush() {
            if (this.read != null && !this.read.Value)
                this.stream.Flush();
        }
        /// <summary>
        /// Progress is reported through DataProcessed instead of Length and Position.
        /// </summary>
        public override long Length {
            get {
                throw new System.NotSupportedException();
            }
        }
        public override long Position {
            get {
                throw new System.NotSupportedException();
            }

            set {
                throw new System.NotSupportedException();
            }
        }

        /// <summary>
        /// In Compress mode this returns compressed bytes, produced page by page from the raw
        /// database in the inner stream. In Decompress mode it returns raw database bytes decoded
        /// from compressed or plain SQLite input. The first call reads and checks the header and
        /// fixes the direction to reading, so a later Write throws. Fewer than count bytes come
        /// back only at the end of the data, and 0 once everything has been returned.
        /// </summary>
        public override int Read(byte[] buffer, int offset, int count) {
            if (this.read == null) {
                this.read = true;
                if (this.mode == System.IO.Compression.CompressionMode.Compress) {
                    // The 100-byte header is read first so the page size at offsets 16 and 17 can
                    // be checked before a page-sized buffer is allocated.
                    var header = new byte[SqLiteHeaderSize];
                    SqLiteCompressStream.ReadBytes(this.stream, header, 0, SqLiteMagic.Length);
                    for (int i=0; i < SqLiteMagic.Length; i++) {
                        if (header[i] != SqLiteMagic[i])
                            throw new System.IO.InvalidDataException(Properties.Resources.DataNotSqliteDatabase);
                    }
                    SqLiteCompressStream.ReadBytes(this.stream, header, SqLiteMagic.Length, header.Length - SqLiteMagic.Length);
                    // Precedence makes this (header[16] + (header[17] << 8)) << 8, which reads
                    // SQLite's big-endian page size. Bytes 0x10 0x00 give (16 + 0) << 8 = 4096,
                    // and bytes 0x00 0x01, SQLite's code for 65536, give (0 + 256) << 8 = 65536.
                    int pageSize = header[16] + (header[17] << 8) << 8;
                    if (pageSize < 512 || pageSize > 65536)
                        throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.InvalidPageSize, pageSize));
                    AnalyzeHeader(header);
                    this.algorithm = this.algorithm ?? CompressionAlgorithm.RemoveZeros;
                    // The first page is rebuilt from the header plus the rest of the page, so it
                    // is encoded the same way as every later page.
                    this.pageBuffer = new byte[pageSize];
                    System.Buffer.BlockCopy(header, 0, this.pageBuffer, 0, header.Length);
                    SqLiteCompressStream.ReadBytes(this.stream, this.pageBuffer, header.Length, pageSize - header.Length);
                    this.memoryStream = new System.IO.MemoryStream();
                    // The compressed header is written once, ahead of the first page's record.
                    // With RemoveZeros and 4096-byte pages the two varints are 0x01 and 0xA0 0x00.
                    this.memoryStream.Write(CompressedSqLiteMagic, 0, CompressedSqLiteMagic.Length);
                    SqLiteCompressStream.WriteVariableLengtInteger(this.memoryStream, (byte) this.algorithm.Value);
                    SqLiteCompressStream.WriteVariableLengtInteger(this.memoryStream, pageSize);
                    switch (this.algorithm.Value) {
                        case CompressionAlgorithm.NotCompressed: {
                            this.memoryStream.Write(this.pageBuffer, 0, pageSize);
                            break;
                        }
                        case CompressionAlgorithm.RemoveZeros: {
                            SqLiteCompressStream.RemoveZerosFromPage(this.pageBuffer, 0, pageSize, this.memoryStream);
                            break;
                        }
                        default: {
                            throw new System.NotImplementedException();
                        }
                    }
                    // dbPosition counts raw database bytes consumed, here one whole page.
                    this.dbPosition = pageSize;
                    OnDataProcessed();
                    // Rewound so the drain loop below serves the buffered bytes from the start.
                    this.memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
                }
                else {
                    bool notCompressed = false;
                    // Only 4 bytes are read at first. If they are not CSLT, they are reused as the
                    // start of the 16-byte SQLite magic.
                    byte[] header = new byte[CompressedSqLiteMagic.Length];
                    if (!SqLiteCompressStream.TryReadBytes(this.stream, header, 0, SqLiteCompressStream.CompressedSqLiteMagic.Length))
                        throw new System.IO.InvalidDataException(Properties.Resources.DataNotCompressedSqliteDatabase);
                    for (int i=0; i < SqLiteCompressStream.CompressedSqLiteMagic.Length; i++) {
                        if (header[i] != SqLiteCompressStream.CompressedSqLiteMagic[i]) {
                            notCompressed = true;
                            break;
                        }
                    }
                    if (notCompressed) {
                        for (int i=0; i < SqLiteMagic.Length; i++) {
                            // The first 4 magic bytes come from header and the rest from the
                            // stream. ReadByte returns -1 at the end, which never equals a magic
                            // byte, so truncated input fails here.
                            int value = i < header.Length ? header[i] : this.stream.ReadByte();
                            if (value != SqLiteCompressStream.SqLiteMagic[i])
                                throw new System.IO.InvalidDataException(Properties.Resources.DataNotCompressedSqliteDatabase);
                        }
                        // Bytes 16 and 17 follow the 16-byte magic and hold the page size, decoded
                        // the same way as in the compress path.
                        var n1 = this.stream.ReadByte();
                        if (n1 == -1)
                            throw new System.IO.InvalidDataException(Properties.Resources.DataNotCompressedSqliteDatabase);
                        var n2 = this.stream.ReadByte();
                        if (n2 == -1)
                            throw new System.IO.InvalidDataException(Properties.Resources.DataNotCompressedSqliteDatabase);
                        int pageSize = n1 + (n2 << 8) << 8;
                        if (pageSize < 512 || pageSize > 65536)
                            throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.InvalidPageSize, pageSize));
                        // Plain SQLite input is passed through. The first page is rebuilt in
                        // pageBuffer, and every later page is copied raw.
                        this.algorithm = CompressionAlgorithm.NotCompressed;
                        this.pageBuffer = new byte[pageSize];
                        System.Buffer.BlockCopy(SqLiteMagic, 0, this.pageBuffer, 0, SqLiteMagic.Length);
                        // position serves as the fill index while the page is rebuilt, then is
                        // reset to 0 so the whole page is served.
                        this.position = SqLiteMagic.Length;
                        this.pageBuffer[this.position++] = (byte) n1;
                        this.pageBuffer[this.position++] = (byte) n2;
                        SqLiteCompressStream.ReadBytes(this.stream, this.pageBuffer, this.position, this.pageBuffer.Length - this.position);
                        AnalyzeHeader(this.pageBuffer);
                        this.dbPosition = this.pageBuffer.Length;
                        OnDataProcessed();
                        this.position = 0;
                    }
                    else {
                        // The number is range-checked before the byte cast so that a larger value
                        // cannot be truncated into a defined enum value; 257, for example, would
                        // otherwise become 1, RemoveZeros.
                        var algorithmValue = SqLiteCompressStream.ReadVariableLengtInteger(this.stream);
                        if (algorithmValue < 0 || algorithmValue > 255)
                            throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.UnknownAlgorithm, algorithmValue));
                        this.algorithm = (CompressionAlgorithm) (byte) algorithmValue;
                        if (!System.Enum.IsDefined(typeof(CompressionAlgorithm), this.algorithm))
                            throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.UnknownAlgorithm, algorithmValue));
                        var size = SqLiteCompressStream.ReadVariableLengtInteger(this.stream);
                        if (size < 512 | size > 65536)
                            throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.InvalidPageSize, size));
                        var pageSize = (int) size;
                        this.pageBuffer = new byte[pageSize];
                        // position equal to the buffer length marks the buffer as already drained,
                        // so the copy loop below decodes the first page before serving anything.
                        this.position = pageSize;
                        switch (this.algorithm.Value) {
                            case CompressionAlgorithm.NotCompressed: {
                                break;
                            }
                            case CompressionAlgorithm.RemoveZeros: {
                                break;
                            }
                            default: {
                                throw new System.NotImplementedException();
                            }
                        }
                    }
                }
            }
            else if (!this.read.Value)
                throw new System.NotSupportedException();
            // Drains the encoded bytes of the current page. When they run out, the next full page
            // is read from the inner stream and encoded into the emptied memoryStream, and
            // draining continues until count is met or the input ends.
            if (this.mode == System.IO.Compression.CompressionMode.Compress) {
                // memoryStream is null only after Close.
                if (object.ReferenceEquals(null, this.memoryStream))
                    throw new System.ObjectDisposedException(this.GetType().Name);
                int totalBytesRead = 0;
                for (;;) {
                    int n = this.memoryStream.Read(buffer, offset, count);
                    totalBytesRead += n;
                    offset += n;
                    count -= n;
                    if (count == 0)
                        return totalBytesRead;
                    // pageBuffer is null once the inner stream has ended.
                    if (object.ReferenceEquals(null, this.pageBuffer))
                        return totalBytesRead;
                    this.memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
                    this.memoryStream.SetLength(0);
                    // If the inner stream ends before a whole page is read, pageBuffer becomes
                    // null and no further pages are produced.
                    if (!SqLiteCompressStream.TryReadBytes(this.stream, this.pageBuffer, 0, this.pageBuffer.Length)) {
                        this.pageBuffer = null;
                        return totalBytesRead;
                    }
                    switch (this.algorithm.Value) {
                    case CompressionAlgorithm.NotCompressed: {
                        this.memoryStream.Write(this.pageBuffer, 0, this.pageBuffer.Length);
                        break;
                    }
                    case CompressionAlgorithm.RemoveZeros: {
                        RemoveZerosFromPage(this.pageBuffer, 0, this.pageBuffer.Length, this.memoryStream);
                        break;
                    }
                    default: {
                        throw new System.NotImplementedException();
                    }
                    }
                    this.memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
                    this.dbPosition += this.pageBuffer.Length;
                    OnDataProcessed();
                }
            }
            // Int32.MinValue is the closed marker that Close stores in position.
            if (this.position == System.Int32.MinValue)
                throw new System.ObjectDisposedException(this.GetType().Name);
            int totalBytesCopied = 0;
            // Serves what is left of the current decoded page, then decodes the next page in
            // place. pageBuffer becomes null when the input ends.
            while (!object.ReferenceEquals(null, this.pageBuffer)) {
                int n = System.Math.Min(this.pageBuffer.Length - this.position, count);
                System.Buffer.BlockCopy(this.pageBuffer, this.position, buffer, offset, n);
                this.position += n;
                totalBytesCopied += n;
                offset += n;
                count -= n;
                if (count == 0)
                    return totalBytesCopied;
                switch (this.algorithm.Value) {
                    case CompressionAlgorithm.NotCompressed: {
                        if (!TryReadBytes(this.stream, this.pageBuffer, 0, this.pageBuffer.Length)) {
                            this.pageBuffer = null;
                        }
                        break;
                    }
                    case CompressionAlgorithm.RemoveZeros: {
                        // TryAddZerosToPage returns false only when the input ends just before a
                        // record's type byte; input cut off inside a record throws instead.
                        if (!TryAddZerosToPage(this.stream, this.pageBuffer, 0, this.pageBuffer.Length)) {
                            this.pageBuffer = null;
                        }
                        break;
                    }
                    default: {
                        throw new System.NotImplementedException();
                    }
                }
                this.position = 0;
                if (!object.ReferenceEquals(null, this.pageBuffer)) {
                    // dbLength still 0 means no header has been analysed yet. The first decoded
                    // page of compressed input holds the SQLite header, so it sets dbLength.
                    if (this.dbLength == 0) {
                        AnalyzeHeader(this.pageBuffer);
                    }
                    this.dbPosition += this.pageBuffer.Length;
                    OnDataProcessed();
                }
            }
            return totalBytesCopied;
        }

        public override long Seek(long offset, System.IO.SeekOrigin origin) {
            throw new System.NotSupportedException();
        }
        public override void SetLength(long value) {
            throw new System.NotSupportedException();
        }
        /// <summary>
        /// In Compress mode this accepts raw database bytes and writes compressed output to the
        /// inner stream as pages complete. In Decompress mode it accepts compressed or plain SQLite
        /// bytes and writes raw database bytes to the inner stream. The first call fixes the
        /// direction to writing, so a later Read throws. Input may arrive in pieces of any size,
        /// and partial headers and pages are buffered between calls.
        /// </summary>
        public override void Write(byte[] buffer, int offset, int count) {
            if (this.read == null) {
                this.read = false;
                if (this.mode == System.IO.Compression.CompressionMode.Compress) {
                    this.algorithm = this.algorithm ?? CompressionAlgorithm.RemoveZeros;
                    // A 100-byte pageBuffer marks the header stage, because the page size is not
                    // known until the header has been gathered.
                    this.pageBuffer = new byte[SqLiteHeaderSize];
                    this.position = 0;
                }
                else {
                    // memoryStream gathers compressed input, and pageBuffer stays null until the
                    // compressed header has been parsed.
                    this.memoryStream = new System.IO.MemoryStream();
                }
            }
            else if (this.read.Value)
                throw new System.NotSupportedException();
            if (this.mode == System.IO.Compression.CompressionMode.Compress) {
                if (this.position == System.Int32.MinValue)
                    throw new System.ObjectDisposedException(this.GetType().Name);
                // Header-stage test. Real page sizes are at least 512, so once the page buffer is
                // allocated this branch is not taken again.
                if (this.pageBuffer.Length == SqLiteHeaderSize)
                {
                    int n = System.Math.Min(this.pageBuffer.Length - this.position, count);
                    System.Buffer.BlockCopy(buffer, offset, this.pageBuffer, this.position, n);
                    offset += n;
                    count -= n;
                    this.position += n;
                    // Returns until all 100 header bytes have arrived, which may take several
                    // calls.
                    if (this.position != this.pageBuffer.Length)
                        return;
                    for (int i=0; i < SqLiteMagic.Length; i++) {
                        if (this.pageBuffer[i] != SqLiteMagic[i])
                            throw new System.IO.InvalidDataException(Properties.Resources.DataNotSqliteDatabase);
                    }

                    var pageSize = this.pageBuffer[16] + (this.pageBuffer[17] << 8) << 8;
                    if (pageSize < 512 || pageSize > 65536)
                        throw new System.IO.InvalidDataException(Properties.Resources.DataNotSqliteDatabase);

                    // Runs before the page buffer replaces the header buffer, while the header
                    // bytes are still at hand.
                    AnalyzeHeader(this.pageBuffer);

                    var bb = new byte[pageSize];
                    // When the whole header came from this call and the call also holds a full
                    // page, offset and count are rewound so pages are encoded straight from the
                    // caller's buffer. Example: page size 4096 and one Write of 8192 bytes gives n
                    // = 100 and count = 8092; since 8192 >= 4096, count returns to 8192 and two
                    // pages are encoded directly. Otherwise the header bytes are copied into the
                    // new buffer and position stays at 100.
                    if (n == this.pageBuffer.Length && n + count >= pageSize)
                    {
                        count += n;
                        offset -= n;
                        this.position = 0;
                    }
                    else
                        System.Buffer.BlockCopy(this.pageBuffer, 0, bb, 0, this.pageBuffer.Length);
                    this.pageBuffer = bb;
                    
                    // The compressed header goes out before any page data.
                    this.stream.Write(CompressedSqLiteMagic, 0, CompressedSqLiteMagic.Length);
                    WriteVariableLengtInteger(this.stream, (byte) this.algorithm.Value);
                    WriteVariableLengtInteger(this.stream, pageSize);
                    switch (this.algorithm.Value) {
                        case CompressionAlgorithm.NotCompressed: {
                            // For NotCompressed, the 100 header bytes held in pageBuffer are
                            // written raw and position returns to 0. In the rewound case position
                            // is already 0, and the caller's bytes are written by the loop below.
                            if (this.position != 0) {
                                this.stream.Write(this.pageBuffer, 0, this.position);
                                this.dbPosition = this.position;
                                this.position = 0;
                                OnDataProcessed();
                            }

                            break;
                        }
                        case CompressionAlgorithm.RemoveZeros: {
                            break;
                        }
                        default: {
                            throw new System.NotImplementedException();
                        }

                    }
                }
                for (;;) {
                    if (count == 0)
                        return;
                    // With no partial page pending, NotCompressed copies all bytes straight
                    // through. RemoveZeros encodes whole pages directly from the caller's buffer,
                    // without copying them into pageBuffer.
                    if (this.position == 0) {
                        switch (this.algorithm.Value) {
                            case CompressionAlgorithm.NotCompressed: {
                                this.stream.Write(buffer, offset, count);
                                this.dbPosition += count;
                                OnDataProcessed();
                                return;
                            }
                            case CompressionAlgorithm.RemoveZeros: {
                                break;
                            }
                            default: {
                                throw new System.NotImplementedException();
                            }
                        }
                        while (count >= this.pageBuffer.Length) {
                            RemoveZerosFromPage(buffer, offset, this.pageBuffer.Length, this.stream);
                            this.dbPosition += this.pageBuffer.Length;
                            OnDataProcessed();
                            count -= this.pageBuffer.Length;
                            if (count == 0)
                                return;
                            offset += this.pageBuffer.Length;
                        }
                    }
                    // The remaining bytes top up pageBuffer, and an incomplete page waits there
                    // for the next Write.
                    int n = System.Math.Min(this.pageBuffer.Length - this.position, count);
                    System.Buffer.BlockCopy(buffer, offset, this.pageBuffer, this.position, n);
                    offset += n;
                    count -= n;
                    this.position += n;
                    if (this.position != this.pageBuffer.Length)
                        return;
                    switch (this.algorithm.Value) {
                        case CompressionAlgorithm.NotCompressed: {
                            this.stream.Write(this.pageBuffer, 0, this.position);
                            this.dbPosition += this.position;
                            OnDataProcessed();
                            break;
                        }
                        case CompressionAlgorithm.RemoveZeros: {
                            // Once the page is full it is encoded, and position is reset so the
                            // loop can go on with any leftover input.
                            RemoveZerosFromPage(this.pageBuffer, 0, this.position, this.stream);
                            this.dbPosition += this.pageBuffer.Length;
                            OnDataProcessed();
                            break;
                        }
                        default: {
                            throw new System.NotImplementedException();
                        }
                    }
                    this.position = 0;
                }
            }
            // memoryStream is null once Close has run.
            if (object.ReferenceEquals(null, this.memoryStream))
                throw new System.ObjectDisposedException(this.GetType().Name);
            // Compressed header stage: collects 22 bytes, then decides between CSLT input and
            // plain SQLite input.
            if (object.ReferenceEquals(null, this.pageBuffer)) {
                // Takes only what is missing up to 22 bytes, so memoryStream holds at most 22
                // bytes here and the rest of the caller's buffer is left for the page handling
                // below.
                int n = System.Math.Min(count, NeededHeaderSize - (int) this.memoryStream.Length);
                this.memoryStream.Write(buffer, offset, n);
                offset += n;
                count -= n;
                if (this.memoryStream.Length < NeededHeaderSize)
                    return;
                bool notCompressed = false;
                this.memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
                for (int i=0; i < SqLiteCompressStream.CompressedSqLiteMagic.Length; i++) {
                    if (this.memoryStream.ReadByte() != SqLiteCompressStream.CompressedSqLiteMagic[i])
                    {
                        notCompressed = true;
                        break;
                    }
                }
                
                int pageSize;
                if (notCompressed) {
                    this.memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
                    for (int i=0; i < SqLiteCompressStream.SqLiteMagic.Length; i++) {
                        if (this.memoryStream.ReadByte() != SqLiteCompressStream.SqLiteMagic[i])
                            throw new System.IO.InvalidDataException(Properties.Resources.DataNotCompressedSqliteDatabase);
                    }
                    var n1 = this.memoryStream.ReadByte();
                    if (n1 == -1)
                        throw new System.IO.InvalidDataException(Properties.Resources.DataNotCompressedSqliteDatabase);
                    var n2 = this.memoryStream.ReadByte();
                    if (n2 == -1)
                        throw new System.IO.InvalidDataException(Properties.Resources.DataNotCompressedSqliteDatabase);
                    pageSize = n1 + (n2 << 8) << 8;
                    if (pageSize < 512 || pageSize > 65536)
                        throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.InvalidPageSize, pageSize));
                    // Plain input is then forwarded unchanged. memoryStream is rewound so all 22
                    // buffered bytes are forwarded too.
                    this.algorithm = CompressionAlgorithm.NotCompressed;
                    this.memoryStream.Seek(0, System.IO.SeekOrigin.Begin);
                }
                else {
                    // Reading from memoryStream leaves its Position just after the header, where
                    // the first page record starts.
                    var algorithmValue = SqLiteCompressStream.ReadVariableLengtInteger(this.memoryStream);
                    if (algorithmValue < 0 || algorithmValue > 255)
                        throw new System.IO.InvalidDataException(Properties.Resources.UnknownAlgorithm);
                    this.algorithm = (CompressionAlgorithm) (byte) algorithmValue;
                    if (!System.Enum.IsDefined(typeof(CompressionAlgorithm), this.algorithm))
                        throw new System.IO.InvalidDataException(Properties.Resources.UnknownAlgorithm);
                    var size = SqLiteCompressStream.ReadVariableLengtInteger(this.memoryStream);
                    if (size < 512 | size > 65536)
                        throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.InvalidPageSize, size));
                    pageSize = (int) size;
                }

                switch (this.algorithm.Value)
                {
                    case CompressionAlgorithm.NotCompressed:
                    {
                        // For NotCompressed, pageBuffer only collects the first 100 raw bytes for
                        // AnalyzeHeader. All bytes are forwarded to the inner stream as they
                        // arrive, and dbLength stays -1 until the header is complete.
                        this.pageBuffer = new byte[SqLiteHeaderSize];
                        this.dbLength = -1;
                        // Bytes already buffered past the header; for plain input this is all 22
                        // bytes.
                        int remaining = (int) (this.memoryStream.Length - this.memoryStream.Position);
                        if (remaining != 0)
                        {
                            this.position = System.Math.Min(this.pageBuffer.Length, remaining);
                            SqLiteCompressStream.ReadBytes(this.memoryStream, this.pageBuffer, 0, this.position);
                            this.stream.Write(this.pageBuffer, 0, this.position);
                            this.dbPosition += this.position;
                            remaining -= this.position;
                            if (remaining != 0)
                            {
                                var bb = new byte[remaining];
                                SqLiteCompressStream.ReadBytes(this.memoryStream, bb, 0, remaining);
                                this.stream.Write(bb, 0, remaining);
                                this.dbPosition += remaining;
                            }

                            if (this.position == this.pageBuffer.Length)
                            {
                                AnalyzeHeader(this.pageBuffer);
                                this.pageBuffer = new byte[0];
                                this.position = 0;
                            }

                            OnDataProcessed();
                        }

                        // memoryStream is emptied because its bytes have now been forwarded.
                        this.memoryStream.Seek(0,System.IO.SeekOrigin.Begin);
                        this.memoryStream.SetLength(0);
                        break;
                    }
                    case CompressionAlgorithm.RemoveZeros:
                    {
                        // For RemoveZeros, position becomes the read offset of the first undecoded
                        // record in memoryStream. The stream is left at its end so that new input
                        // is appended.
                        this.pageBuffer = new byte[pageSize];
                        this.position = (int) this.memoryStream.Position;
                        this.memoryStream.Seek(0, System.IO.SeekOrigin.End);
                        break;
                    }
                    default:
                    {
                        throw new System.NotImplementedException();
                    }
                }
            }

            switch (this.algorithm.Value) {
                case CompressionAlgorithm.NotCompressed: {
                    // A zero-length pageBuffer means the header has already been captured and
                    // analysed. Being non-null, it also keeps the header stage from running again.
                    if (this.pageBuffer.Length != 0) {
                        var n = System.Math.Min(count, this.pageBuffer.Length - this.position);
                        System.Buffer.BlockCopy(buffer, offset, this.pageBuffer, this.position, n);
                        this.position += n;
                        if (this.position == this.pageBuffer.Length) {
                            AnalyzeHeader(this.pageBuffer);
                            this.pageBuffer = new byte[0];
                            this.position = 0;
                        }
                    }

                    // All of the caller's bytes are forwarded, including those just copied for the
                    // header.
                    this.stream.Write(buffer, offset, count);
                    this.dbPosition += count;
                    OnDataProcessed();
                    break;
                }
                case CompressionAlgorithm.RemoveZeros: {
                    // Appends input to memoryStream and decodes page records whenever enough data
                    // is buffered.
                    for (;;) {
                        if (count == 0)
                            return;
                        
                        int remaining = (int) this.memoryStream.Length - this.position;
                        // Decoding waits until at least pageBuffer.Length + 1 bytes are unread,
                        // the size of a page stored raw as a type 0 record; for 4096-byte pages
                        // that is 4097 bytes. Each step appends input only up to that mark, so
                        // records are decoded as early as possible, and any input left in count
                        // goes round the loop again.
                        while (remaining < this.pageBuffer.Length + 1) {
                            int amountRequiredToOverlap = this.pageBuffer.Length + 1 - remaining;
                            var n = System.Math.Min(amountRequiredToOverlap, count);
                            this.memoryStream.Write(buffer, offset, n);
                            offset += n;
                            count -= n;
                            remaining = (int) this.memoryStream.Length - this.position;
                            if (count == 0)
                                break;
                        }

                        if (remaining >= this.pageBuffer.Length + 1)
                        {
                            this.memoryStream.Seek(this.position, System.IO.SeekOrigin.Begin);
                            do {
                                // The return value goes unused here, since at least one unread
                                // byte guarantees a type byte is present.
                                TryAddZerosToPage(this.memoryStream, this.pageBuffer, 0, this.pageBuffer.Length);
                                if (this.dbLength == 0) {
                                    AnalyzeHeader(this.pageBuffer);
                                }

                                this.stream.Write(this.pageBuffer, 0, this.pageBuffer.Length);
                                this.dbPosition += this.pageBuffer.Length;
                                OnDataProcessed();
                                // Decoding continues while another pageBuffer.Length + 1 bytes
                                // remain past the current read position.
                                remaining = (int) (this.memoryStream.Length - this.memoryStream.Position);
                            } while (remaining >= this.pageBuffer.Length + 1);
                            // Saves the read offset and seeks to the end so the next Write appends
                            // after the buffered data.
                            this.position = (int) this.memoryStream.Position;
                            this.memoryStream.Seek(0, System.IO.SeekOrigin.End);
                        }

                        // When more than 32 pages' worth is buffered (131072 bytes for 4096-byte
                        // pages), the undecoded tail is moved to the front so memoryStream does
                        // not keep growing over a long write.
                        if (this.memoryStream.Length > this.pageBuffer.Length * 32) {
                            remaining = (int) this.memoryStream.Length - this.position;
                            if (remaining > 0) {
                                this.memoryStream.Seek(this.position,System.IO.SeekOrigin.Begin);
                                var buf = new byte[remaining];
                                this.memoryStream.Read(buf, 0, remaining);
                                this.memoryStream.Seek(0,System.IO.SeekOrigin.Begin);
                                this.memoryStream.SetLength(0);
                                this.memoryStream.Write(buf, 0, remaining);
                                this.position = 0;
                            }
                        }
                    }
                }
                default: {
                    throw new System.NotImplementedException();
                }
            }
        }

        public override bool CanTimeout {
            get {
                return this.stream.CanTimeout;
            }
        }

        /// <summary>
        /// For decompress writes, records still buffered below the pageBuffer.Length + 1 threshold
        /// are decoded and written here, so Close is needed to get the final pages; Stream.Dispose
        /// also reaches this method. Afterwards position holds Int32.MinValue and memoryStream is
        /// null, so Read or Write after first use throws ObjectDisposedException.
        /// </summary>
        public override void Close() {
            if (this.read != null && !this.read.Value && this.mode == System.IO.Compression.CompressionMode.Decompress && !object.ReferenceEquals(null, this.memoryStream) && !object.ReferenceEquals(null, this.pageBuffer))
            {
                // For NotCompressed, memoryStream was emptied after the header, so remaining is
                // not positive and nothing is decoded.
                int remaining = (int) (this.memoryStream.Length - this.position);
                if (remaining > 0)
                {
                    this.memoryStream.Seek(this.position, System.IO.SeekOrigin.Begin);
                    do {
                        // Here the input ending before a type byte is an error, because remaining
                        // showed there were unread bytes.
                        if (!TryAddZerosToPage(this.memoryStream, this.pageBuffer, 0, this.pageBuffer.Length)) {
                            throw new System.IO.InvalidDataException(Properties.Resources.UnexpectedEndOfStream);
                        }
                        
                        this.stream.Write(this.pageBuffer,0,this.pageBuffer.Length);
                        this.dbPosition += this.pageBuffer.Length;
                        OnDataProcessed();
                        remaining = (int) (this.memoryStream.Length - this.memoryStream.Position);
                    } while (remaining > 0);
                }

                this.memoryStream.Seek(0,System.IO.SeekOrigin.Begin);
                this.memoryStream.SetLength(0);
                this.position = 0;
            }

            if (!object.ReferenceEquals(null, this.memoryStream)) {
                this.memoryStream.Close();
                this.memoryStream.Dispose();
                this.memoryStream = null;
            }

            this.pageBuffer = null;
            this.position = System.Int32.MinValue;
            if (!this.leaveOpen ) {
                this.stream.Close();
                this.stream.Dispose();
                // Set so that a second Close leaves the already closed inner stream alone.
                this.leaveOpen = true;
            }
        }
        /// <summary>
        /// Sets dbLength to the page size times the page count at offsets 28 to 31, but only when
        /// the change counter at 24 to 27 equals the version-valid-for number at 92 to 95;
        /// otherwise dbLength is -1, meaning unknown. Example: page-size bytes 0x10 0x00 and count
        /// bytes 00 00 01 00 give 4096 × 256 = 1048576.
        /// </summary>
        private void AnalyzeHeader(byte[] header)
        {
            int pageSize = header[16]+(header[17]<<8)<<8;
            uint headerChange = (((uint) header[24])<<24) + (((uint) header[25])<<16) + (((uint) header[26])<<8) + header[27];
            uint versionValidFor = (((uint) header[92])<<24) + (((uint) header[93])<<16) + (((uint) header[94])<<8) + header[95];
            if (headerChange == versionValidFor) {
                // The uint cast keeps a count whose top bit is set from turning negative when
                // widened to long.
                long dbPages = (uint)((header[28]<<24)+(header[29]<<16)+(header[30]<<8)+header[31]);
                this.dbLength = dbPages * pageSize;
            }
            else {
                this.dbLength = -1;
            }
        }

        /// <summary>
        /// Reads the event field once into a local, so a handler removed between the check and the
        /// call cannot cause a null invocation.
        /// </summary>
        private void OnDataProcessed()
        {
            var d = DataProcessed;
            if (!object.ReferenceEquals(null, d))
                d(this.dbPosition, this.dbLength);
        }
        
        // A simple pair of functions for short-term RLE.
        private static void RemoveZerosFromPage(byte[] data, int offset, int length, System.IO.Stream output) {
            // Writes one record covering data[offset .. offset+length). The record is type 0 plus
            // the raw bytes when there is no zero run of 32 or more bytes, and otherwise a tree of
            // records built from the runs FindZeroBlocks finds. The callers here always pass one
            // whole page.
            var zeroBlocks = FindZeroBlocks(data, offset, length);
            if (object.ReferenceEquals(null, zeroBlocks)) {
                RecursiveRemoveZerosFromPage(data, offset, length, null, 0, -1, output);
            }
            else {
                RecursiveRemoveZerosFromPage(data, offset, length, zeroBlocks, 0, zeroBlocks.Count -1, output);
            }
        }
        /// <summary>
        /// Scans once and returns (start, length) pairs, in increasing order and not overlapping,
        /// for each run of at least 32 zero bytes. It returns null rather than an empty list when
        /// there are none. Example: with offset 0, a 4096-byte page whose last 1000 bytes are zero
        /// yields one pair (3096, 1000), while a run of 31 zeros is ignored.
        /// </summary>
        private static System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<int,int>> FindZeroBlocks(byte[] data, int offset, int length) {
            System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<int,int>> zeroBlocks = null;
            int n = offset;
            int limit = offset + length;
            while (n < limit) {
                if (data[n++] == 0) {
                    int start = n-1;
                    while (n < limit && data[n] == 0) {
                        n++;
                    }
                    int gap = n - start;
                    if (gap >= 32) {
                        if (object.ReferenceEquals(null, zeroBlocks)) {
                            zeroBlocks = new System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<int,int>>();
                        }
                        zeroBlocks.Add(new System.Collections.Generic.KeyValuePair<int,int>(start,gap));
                    }
                }
            }
            return zeroBlocks;
        }
        // Replaces a sorted, non-overlapping list of blocks with bytes with value 0x00 with a shorter list containing 0x01 and the number of bytes in each block.
        // Does a binary descent on the list of gaps.
        private static void RecursiveRemoveZerosFromPage(byte[] data, int offset, int length, System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<int,int>> gaps, int startGapIndex, int endGapIndex, System.IO.Stream output) {
            // No gaps: type 0 followed by all length bytes. TryAddZerosToPage reads exactly length
            // bytes back, so the record needs no length field.
            if (startGapIndex > endGapIndex) {
                output.WriteByte(0);
                output.Write(data, offset, length);
            }
            else if (startGapIndex == endGapIndex) {
                var pair = gaps[startGapIndex];
                // The gap reaches the end of the range, so types 1 and 2 store only the leading
                // byte count n in 1 or 2 bytes, and the trailing zeros follow from the range
                // length. Example: a 4096-byte range with gap (3096, 1000) at offset 0 gives n =
                // 3096, so type 2, bytes 0x0C 0x18, then 3096 data bytes.
                if (pair.Key + pair.Value == (offset + length)) {
                    var n = length - pair.Value;
                    if (n < 256) {
                        output.WriteByte(1);
                        SqLiteCompressStream.WriteFixedLengthInteger(output,n,1);
                    }
                    else {
                        output.WriteByte(2);
                        SqLiteCompressStream.WriteFixedLengthInteger(output,n,2);
                    }
                    output.Write(data, offset, n);
                }
                else {
                    // The gap lies inside the range, so the n1 bytes before it and the n2 bytes
                    // after it are stored, and types 3 to 6 pick 1- or 2-byte widths. A gap is at
                    // least 32 bytes and a page at most 65536, so n1 and n2 never exceed 65504 and
                    // always fit in 2 bytes.
                    var n1 = pair.Key - offset;
                    var n2 = length - n1 - pair.Value;
                    if (n1 < 256) {
                        if (n2 < 256) {
                            output.WriteByte(3);
                            SqLiteCompressStream.WriteFixedLengthInteger(output,n1,1);
                            SqLiteCompressStream.WriteFixedLengthInteger(output,n2,1);
                        }
                        else {
                            output.WriteByte(4);
                            SqLiteCompressStream.WriteFixedLengthInteger(output,n1,1);
                            SqLiteCompressStream.WriteFixedLengthInteger(output,n2,2);
                        }
                    }
                    else {
                        if (n2 < 256) {
                            output.WriteByte(5);
                            SqLiteCompressStream.WriteFixedLengthInteger(output,n1,2);
                            SqLiteCompressStream.WriteFixedLengthInteger(output,n2,1);
                        }
                        else {
                            output.WriteByte(6);
                            SqLiteCompressStream.WriteFixedLengthInteger(output,n1,2);
                            SqLiteCompressStream.WriteFixedLengthInteger(output,n2,2);
                        }
                    }
                    output.Write(data, offset, n1);
                    output.Write(data, pair.Key + pair.Value, n2);
                }
            }
            else {
                // Several gaps: the range is split after the middle gap m. Type 7 carries the left
                // range's length, followed by the left record for gaps start..m and the right
                // record for gaps m+1..end. Because the left range ends exactly where gap m ends,
                // its last gap always takes the trailing-zero form. Example: gaps 0 to 2 give m =
                // 1, so the left part holds gaps 0 and 1 and the right part gap 2.
                var m = (startGapIndex + endGapIndex) >> 1;
                var pair = gaps[m];
                var n1 = pair.Key + pair.Value;
                output.WriteByte(7);
                SqLiteCompressStream.WriteVariableLengtInteger(output,n1 - offset);
                RecursiveRemoveZerosFromPage(data, offset, n1 - offset, gaps, startGapIndex, m, output);
                RecursiveRemoveZerosFromPage(data, n1, offset + length - n1, gaps, m + 1, endGapIndex, output);
            }
        }

        // Replaces list of blocks with bytes with stream of alternating blocks with bytes with value not 0x00 with blocks with bytes with value 0x00, and make the lengths variable.
        private static bool TryAddZerosToPage(System.IO.Stream input, byte[] data, int offset, int length) {
            // Reads one record and fills data[offset .. offset+length) with exactly length bytes,
            // the reverse of RecursiveRemoveZerosFromPage. It returns false only when the input
            // ends before the type byte; a later shortfall or a count that is too large throws
            // InvalidDataException.
            long value;
            // The type is read as a variable-length integer. Types 0 to 7 are below 128, so the
            // single byte the encoder writes reads back unchanged.
            if (!TryReadVariableLengtInteger(input,out value))
                return false;
            switch (value) {
                case 0: {
                    ReadBytes(input, data, offset, length);
                    break;
                }
                case 1:
                case 2: {
                    // value doubles as the width of n: type 1 reads a 1-byte count, type 2 a
                    // 2-byte count.
                    var n = (int) ReadFixedLengthInteger(input,(int) value);
                    if (n > length)
                        throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.IndicatedNumberOfZeroBytesTooLarge, n));
                    if (n < 0)
                        throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.BadArgumentForBlockType,1));
                    ReadBytes(input, data, offset, n);
                    // Zeros fill from offset + n to the end of the range; for example, n = 3096 of
                    // 4096 clears the last 1000 bytes.
                    System.Array.Clear(data, offset + n, length - n);
                    break;
                }
                case 3:
                case 4:
                case 5:
                case 6: {
                    // Types 3 and 4 store n1 in 1 byte and types 5 and 6 in 2; types 3 and 5 store
                    // n2 in 1 byte and types 4 and 6 in 2.
                    int n1 = (int) ReadFixedLengthInteger(input,value == 3 || value == 4 ? 1 : 2);
                    int n2 = (int) ReadFixedLengthInteger(input,value == 3 || value == 5 ? 1 : 2);
                    if ((n1 + n2) > length)
                        throw new System.IO.InvalidDataException(Properties.Resources.IndicatedNumberOfZeroBytesTooLarge);
                    if (n1 < 0 || n2 < 0)
                        throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.BadArgumentForBlockType,1));
                    ReadBytes(input, data, offset, n1);
                    // The middle gap of length - n1 - n2 bytes is cleared, then the n2 trailing
                    // bytes are placed at the end of the range.
                    System.Array.Clear(data, offset + n1, length - n1 - n2);
                    ReadBytes(input, data, offset + length - n2, n2);
                    break;
                }
                case 7: {
                    var n1 = (int) ReadVariableLengtInteger(input);
                    if (n1 > length)
                        throw new System.IO.InvalidDataException(Properties.Resources.IndicatedNumberOfZeroBytesTooLarge);
                    if (n1 < 0)
                        throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.BadArgumentForBlockType,1));
                    // Both halves must be present; input that ends between them throws rather than
                    // returning false.
                    if (!TryAddZerosToPage(input, data, offset, n1) || !TryAddZerosToPage(input, data, offset + n1, length - n1)) {
                        throw new System.IO.InvalidDataException(Properties.Resources.UnexpectedEndOfStream);
                    }
                    break;
                }
                default: {
                    throw new System.IO.InvalidDataException(System.String.Format(Properties.Resources.UnknownBlockType,value));
                }
            }
            return true;
        }

        /// <summary>
        /// Same as TryReadVariableLengtInteger, but end of input is an error.
        /// </summary>
        private static long ReadVariableLengtInteger(System.IO.Stream stream) {
            long value;
            if (!TryReadVariableLengtInteger(stream, out value))
                throw new System.IO.InvalidDataException(Properties.Resources.UnexpectedEndOfStream);
            
            return value;
        }
        /// <summary>
        /// Returns false only when the stream ends before the first byte, which lets callers detect
        /// a clean end between records; ending after the first byte throws.
        /// </summary>
        private static bool TryReadVariableLengtInteger(System.IO.Stream stream, out long value) {
            // MSB encoding.  
            // In each byte, top bit indicates that another byte follows.  Bottom 7 bits are added to the value and the total shifted 7 places.
            // Values from 9223372036854775808 to 18446744073709551615 (if they are only offset 8 bytes away from the end) are messed up, but that should rarely arise.
            // The is close to Sqlite's varint, but starts with the most significant bits and uses the top bit as a signal for the end of the number.
            ulong value2 = 0;
            // Up to 8 bytes carry 7 bits each. If all 8 have the top bit set, a 9th byte supplies
            // 8 more, for 8 × 7 + 8 = 64 bits. Example: 0xA0 0x00 reads 0x20, then (0x20 << 7) | 0
            // = 4096.
            for (int i=0; i < 8; i++)
            {
                value2 <<= 7;
                var n2 = stream.ReadByte();
                if (n2 == -1)
                {
                    if (i == 0)
                    {
                        value = 0;
                        return false;
                    }
                    throw new System.IO.InvalidDataException(Properties.Resources.UnexpectedEndOfStream);
                }
                var b = (byte) n2;
                value2 |= (byte) (b & 0x7F);
                if ((b & 0x80) == 0)
                {
                    value = (long) value2;
                    return true;
                }
            }
            value2 <<= 8;
            var n8 = stream.ReadByte();
            if (n8 == -1)
                throw new System.IO.InvalidDataException(Properties.Resources.UnexpectedEndOfStream);
            value2 |= (byte) n8;
            value = (long) value2;
            return true;
        }
        /// <summary>
        /// Values with any of the top 8 bits set use the 9-byte form the reader expects after 8
        /// continuation bytes. All others use as few 7-bit groups as needed, most significant
        /// first; 65536, for example, gives 0x84 0x80 0x00.
        /// </summary>
        private static void WriteVariableLengtInteger(System.IO.Stream stream, long value) {
            var ulongValue = (ulong) value;
            if ((ulongValue & 0xFF00000000000000) != 0)
            {
                var b = new byte[9];
                b[8] = (byte) ulongValue; ulongValue >>= 7;
                for (int i=7; i >= 0; i--)
                {
                    b[i] = (byte) ((byte) ulongValue | 0x80); ulongValue >>= 7;
                }
                stream.Write(b, 0, b.Length);
            }
            else
            {
                var b = new byte[8];
                // The last byte has its top bit clear to end the number, and the earlier bytes,
                // filled backwards, have it set.
                b[7] = (byte) ((byte) ulongValue & 0x7F); ulongValue >>= 7;
                int i = 7;
                while (ulongValue != 0)
                {
                    b[--i] = (byte) ((byte) ulongValue | 0x80); ulongValue >>= 7;
                }
                // Writes only the used tail, starting at b[i].
                stream.Write(b, i, b.Length-i);
            }
        }
        /// <summary>
        /// Reads numberOfBytes bytes big-endian; 0x0C 0x18, for example, gives 3096. The callers
        /// here use widths 1 and 2.
        /// </summary>
        private static long ReadFixedLengthInteger(System.IO.Stream stream, int numberOfBytes) {
            // MSB encoding.  
            
            var bytes = new byte[numberOfBytes];
            ReadBytes(stream, bytes, 0, numberOfBytes);
            
            ulong value = 0;
            for (int i=0; ; i++) {
                value |= bytes[i];
                if ((i+1) == numberOfBytes)
                    break;
                value <<= 8;
            }
            return (long) value;
        }
        /// <summary>
        /// Writes the low numberOfBytes bytes of value, big-endian. Higher bits are dropped, which
        /// is why callers pick 2 bytes for counts of 256 or more.
        /// </summary>
        private static void WriteFixedLengthInteger(System.IO.Stream stream, long value, int numberOfBytes) {
            // MSB encoding.  
            ulong xvalue = (ulong) value;
            var bytes = new byte[numberOfBytes];
            for (int i=numberOfBytes-1; i >= 0; i--) {
                bytes[i] = (byte) (xvalue & 0xFF);
                xvalue >>= 8;
            }
            stream.Write(bytes, 0, numberOfBytes);
        }
        
        // Helper functions in case the underlying stream isn't going to always fill the buffer with as many bytes as we ask for.
        private static void ReadBytes(System.IO.Stream stream, byte[] buffer, int offset, int count) {
            // Turns a short read into InvalidDataException for callers that need all count bytes.
            if (!TryReadBytes(stream,buffer,offset,count))
                throw new System.IO.InvalidDataException(Properties.Resources.UnexpectedEndOfStream);
        }
        /// <summary>
        /// Loops because Stream.Read may return fewer bytes than asked. It returns false as soon as
        /// Read returns 0, whether or not part of the range has already been filled.
        /// </summary>
        private static bool TryReadBytes(System.IO.Stream stream, byte[] buffer, int offset, int count) {
            while (count != 0) {
                var n = stream.Read(buffer, offset, count);
                if (n <= 0) {
                    if (n == 0)
                        return false;
                    throw new System.IO.InvalidDataException(Properties.Resources.UnexpectedEndOfStream);
                }
                offset += n;
                count -= n;
            }
            return true;
        }

        /// <summary>
        /// Source of input when reading, and destination of output when writing.
        /// </summary>
        private readonly System.IO.Stream stream;
        private bool leaveOpen;

        private readonly System.IO.Compression.CompressionMode mode;
        /// <summary>
        /// Null until the first Read or Write; then true for reading or false for writing, and the
        /// other operation throws NotSupportedException.
        /// </summary>
        private bool? read;

        /// <summary>
        /// Null until set through Algorithm or chosen on first use; in Decompress mode it comes
        /// from the input.
        /// </summary>
        private CompressionAlgorithm? algorithm;

        /// <summary>
        /// Its role depends on the flow. Compress-read holds the page being encoded; compress-write
        /// holds the 100-byte header, then a partial page; decompress-read holds the decoded page
        /// being served; decompress-write holds the first 100 raw bytes for NotCompressed
        /// (zero-length once analysed) or the decode target page for RemoveZeros. It is null once
        /// read input has ended and after Close.
        /// </summary>
        private byte[] pageBuffer;
        /// <summary>
        /// Index into pageBuffer for the page flows, or the read offset into memoryStream for
        /// RemoveZeros decompress writes; Int32.MinValue after Close.
        /// </summary>
        private int position;

        /// <summary>
        /// In compress-read, the encoded bytes of the current page waiting to be returned; in
        /// decompress-write, the buffered compressed input. Null after Close.
        /// </summary>
        private System.IO.MemoryStream memoryStream;

        /// <summary>
        /// Expected raw database size from AnalyzeHeader: 0 until a header has been analysed, -1
        /// when unknown.
        /// </summary>
        private long dbLength;
        /// <summary>
        /// Raw database bytes read or written so far, reported together with dbLength.
        /// </summary>
        private long dbPosition;

        /// <summary>
        /// The 16-byte SQLite file signature, including its final zero byte.
        /// </summary>
        private static readonly byte[] SqLiteMagic = {
            (byte) 'S', (byte) 'Q', (byte) 'L', (byte) 'i', (byte) 't', (byte) 'e', (byte) ' ', (byte) 'f', (byte) 'o', (byte) 'r', (byte) 'm', (byte) 'a', (byte) 't', (byte) ' ', (byte) '3', (byte) '\0'
        };
        /// <summary>
        /// Marks compressed data. When decompressing, any other first 4 bytes are checked as the
        /// start of a plain SQLite file.
        /// </summary>
        private static readonly byte[] CompressedSqLiteMagic = {
            (byte) 'C', (byte) 'S', (byte) 'L', (byte) 'T'
        };
    }
}
