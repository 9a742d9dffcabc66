/*
 * Defines the COM contract through which menu packages are opened for reading or writing, queried
 * for parts, part dates and image types, and streamed part by part as IStream objects.
 * ManagedIStream serves such an IStream by forwarding each call to a wrapped .NET stream.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace Autodesk.AutoCAD.Customization.Interop
{
    /// <summary>
    /// The COM interface the CAD program uses to read and write menu packages (.cuix): the
    /// extension application hands it to the program through its acadiSetMenuPackageInterface export.
    /// </summary>
    [ComVisible(true)]
    [Guid("5E0A8C3F-2B1D-4C47-9E64-7A0B3D2C1F18")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    internal interface IAcMenuPackage
    {
        /// <summary>
        /// The interface is IUnknown-based, so native callers bind by slot order: members must keep
        /// this declaration order, and each string crosses as a null-terminated UTF-16 pointer.
        /// </summary>
        void OpenForRead([MarshalAs(UnmanagedType.LPWStr)] string filename);
        void OpenForWrite([MarshalAs(UnmanagedType.LPWStr)] string filename);
        void Close();
        bool HasPart([MarshalAs(UnmanagedType.LPWStr)] string partname);
        bool TryGetPartModifiedDate([MarshalAs(UnmanagedType.LPWStr)] string partname, out long ldate);
        long PartModifiedDate([MarshalAs(UnmanagedType.LPWStr)] string partname);
        IStream GetPartStreamForRead([MarshalAs(UnmanagedType.LPWStr)] string partname);
        IStream GetPartStreamForWrite([MarshalAs(UnmanagedType.LPWStr)] string partname, bool bCreateIfNotFound);
        ushort GetImageType([MarshalAs(UnmanagedType.LPWStr)] string imgMoniker);
    }

    /// <summary>A COM IStream over a managed stream (a part of an open package).</summary>
    internal sealed class ManagedIStream : IStream
    {
        /// <summary>
        /// Every IStream call below forwards to this stream; the adapter never closes or disposes
        /// it.
        /// </summary>
        private readonly System.IO.Stream _stream;

        internal ManagedIStream(System.IO.Stream stream)
        {
            if (stream == null)
                throw new ArgumentNullException("stream");
            _stream = stream;
        }

        public void Read(byte[] pv, int cb, IntPtr pcbRead)
        {
            // Fills pv from index 0; fewer than cb bytes, or 0 at the end, can come back, and the
            // count is written only when the caller passed a pointer.
            int read = _stream.Read(pv, 0, cb);
            if (pcbRead != IntPtr.Zero)
                Marshal.WriteInt32(pcbRead, read);
        }

        public void Write(byte[] pv, int cb, IntPtr pcbWritten)
        {
            // Stream.Write writes every byte or throws, so cb is reported as the written count.
            _stream.Write(pv, 0, cb);
            if (pcbWritten != IntPtr.Zero)
                Marshal.WriteInt32(pcbWritten, cb);
        }

        public void Seek(long dlibMove, int dwOrigin, IntPtr plibNewPosition)
        {
            // The COM origins 0, 1 and 2 (set, current, end) line up with SeekOrigin Begin,
            // Current and End, so a plain cast maps them.
            long position = _stream.Seek(dlibMove, (System.IO.SeekOrigin)dwOrigin);
            if (plibNewPosition != IntPtr.Zero)
                Marshal.WriteInt64(plibNewPosition, position);
        }

        public void SetSize(long libNewSize) { _stream.SetLength(libNewSize); }

        public void CopyTo(IStream pstm, long cb, IntPtr pcbRead, IntPtr pcbWritten)
        {
            // Copies in chunks of at most 81920 bytes: for cb 200000 the reads ask for 81920,
            // 81920 and 36160, stopping early if the stream ends, and both counters get the same
            // total.
            byte[] buffer = new byte[(int)Math.Min(cb, 81920)];
            long total = 0;
            int read;
            while (total < cb && (read = _stream.Read(buffer, 0, (int)Math.Min(buffer.Length, cb - total))) > 0)
            {
                pstm.Write(buffer, read, IntPtr.Zero);
                total += read;
            }
            if (pcbRead != IntPtr.Zero)
                Marshal.WriteInt64(pcbRead, total);
            if (pcbWritten != IntPtr.Zero)
                Marshal.WriteInt64(pcbWritten, total);
        }

        public void Commit(int grfCommitFlags) { _stream.Flush(); }

        /// <summary>
        /// NotSupportedException here reaches the COM caller as a failure HRESULT.
        /// </summary>
        public void Revert() { throw new NotSupportedException(); }

        public void LockRegion(long libOffset, long cb, int dwLockType) { throw new NotSupportedException(); }

        public void UnlockRegion(long libOffset, long cb, int dwLockType) { throw new NotSupportedException(); }

        public void Stat(out System.Runtime.InteropServices.ComTypes.STATSTG pstatstg, int grfStatFlag)
        {
            // Only the type and size are filled in; grfStatFlag is ignored and the name and times
            // stay default.
            pstatstg = new System.Runtime.InteropServices.ComTypes.STATSTG();
            pstatstg.type = 2; // STGTY_STREAM
            pstatstg.cbSize = _stream.Length;
        }

        public void Clone(out IStream ppstm) { throw new NotSupportedException(); }
    }
}
