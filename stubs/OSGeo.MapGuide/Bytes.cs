// Stand-in for the map server platform API: byte readers, sources and sinks (resource contents,
// geometry bytes, data files), held in memory.
using System;
using System.IO;
using System.Text;

namespace OSGeo.MapGuide
{
    public class MgMimeType
    {
        public const string Xml = "text/xml";
        public const string Binary = "application/octet-stream";
        public const string Text = "text/plain";
        public const string Agf = "application/agf";
    }

    public class MgByteReader : MgSerializable
    {
        private readonly byte[] bytes;
        private readonly string mimeType;
        private int position;

        /// <summary>
        /// The pointer goes only to the base class. A reader made this way holds no bytes, unlike
        /// the platform's reader, which reads the native reader at that pointer.
        /// </summary>
        public MgByteReader(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { bytes = bytes ?? new byte[0]; }

        public MgByteReader(string contents, string mimeType)
            : this(Encoding.UTF8.GetBytes(contents ?? string.Empty), mimeType) { }

        internal MgByteReader(byte[] bytes, string mimeType)
        {
            this.bytes = bytes ?? new byte[0];
            this.mimeType = mimeType;
        }

        internal byte[] Bytes { get { return bytes; } }

        public long GetLength() { return bytes.Length - position; }

        public int Read(byte[] buffer, int length)
        {
            int n = Math.Max(0, Math.Min(length, bytes.Length - position));
            Array.Copy(bytes, position, buffer, 0, n);
            position += n;
            return n;
        }

        public void Rewind() { position = 0; }

        /// <summary>
        /// Writes every byte whatever has already been read, and leaves the read position
        /// unchanged. The platform writes only what is left to read and uses it up.
        /// </summary>
        public void ToFile(string fileName) { File.WriteAllBytes(fileName, bytes); }

        /// <summary>The contents as UTF-8 text, as the platform gives a text reader's contents.</summary>
        public override string ToString()
        {
            string text = Encoding.UTF8.GetString(bytes);
            return text.Length > 0 && text[0] == '\uFEFF' ? text.Substring(1) : text;
        }
    }

    public class MgByteSource : MgGuardDisposable
    {
        private readonly byte[] bytes;
        private string mimeType = MgMimeType.Binary;

        public MgByteSource(byte[] buffer, int length)
        {
            bytes = new byte[length];
            Array.Copy(buffer, bytes, length);
        }

        public MgByteSource(string fileName)
        {
            bytes = File.ReadAllBytes(fileName);
        }

        public void SetMimeType(string mimeType) { this.mimeType = mimeType; }

        public MgByteReader GetReader() { return new MgByteReader(bytes, mimeType); }
    }

    public class MgByteSink : MgGuardDisposable
    {
        private readonly MgByteReader reader;

        public MgByteSink(MgByteReader reader) { this.reader = reader; }

        public void ToFile(string fileName) { reader.ToFile(fileName); }

        public override string ToString() { return reader.ToString(); }
    }
}
