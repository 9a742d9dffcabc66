/*
 * Adapts a MenuPackage to the IAcMenuPackage interface so callers can open a menu package file,
 * query its parts and their modification dates, and get part streams as COM IStream objects. Each
 * instance owns at most one MenuPackage at a time: opening replaces it, Close disposes it, and the
 * query methods need it open. Dates cross the interface as Windows file-time longs and image types
 * as ushort.
 */
using System;
using System.IO;

namespace Autodesk.AutoCAD.Customization.Interop
{
    internal sealed class MenuPackageInterop : IAcMenuPackage
    {
        /// <summary>
        /// Null when nothing is open; this is the only MenuPackage the wrapper creates and
        /// disposes.
        /// </summary>
        MenuPackage _menuPackage;

        // IAcMenuPackage methods
        //

        void IAcMenuPackage.OpenForRead(string filename)
        {
            // Reopening first disposes the previous package, so one opened for write saves its
            // dates before the new file is opened.
            if (IsOpen())
            {
                (this as IAcMenuPackage).Close();
            }

            _menuPackage = new MenuPackage();
            _menuPackage.OpenPackageForRead(filename);

            // MenuPackage reports a failed open by return value rather than by throwing, so the
            // result is checked through IsOpen and turned into an IOException after the half-made
            // instance is disposed.
            if (!IsOpen())
            {
                (this as IAcMenuPackage).Close();
                throw new IOException("MenuPackageInterop.IAcMenuPackage.OpenForRead(), package not open");
            }
        }

        void IAcMenuPackage.OpenForWrite(string filename)
        {
            if (IsOpen())
            {
                (this as IAcMenuPackage).Close();
            }

            _menuPackage = new MenuPackage();
            _menuPackage.OpenPackageForWrite(filename);

            if (!IsOpen())
            {
                (this as IAcMenuPackage).Close();
                throw new IOException("MenuPackageInterop.IAcMenuPackage.OpenForWrite(), package not open");
            }
        }

        void IAcMenuPackage.Close()
        {
            // A second call does nothing once the field is null; disposing a package opened for
            // write saves its dates table before the file closes.
            if (_menuPackage != null)
            {
                _menuPackage.Dispose();
                _menuPackage = null;
            }
        }

        bool IAcMenuPackage.HasPart(string partname)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackageInterop.IAcMenuPackage.HasPart()");
            }

            // Unlike the stream getters, the query methods throw on a closed package instead of
            // returning null.
            if (!IsOpen()) 
            {
                throw new IOException("MenuPackageInterop.IAcMenuPackage.HasPart(), package not open");
            }

            return _menuPackage.HasPart(partname);
        }

        bool IAcMenuPackage.TryGetPartModifiedDate(string partname, out long ldate)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackageInterop.IAcMenuPackage.TryGetPartModifiedDate()");
            }

            if (!IsOpen()) 
            {
                throw new IOException("MenuPackageInterop.IAcMenuPackage.TryGetPartModifiedDate(), package not open");
            }

            // ldate is set first so it has a defined value on the false path; the date comes from
            // the package's in-memory table, not from the zip entry.
            ldate = 0;
            DateTime modDate = DateTime.Now;
            if (!_menuPackage.TryGetPartModifiedDate(partname, out modDate))
            {
                return false;
            }

            // ToFileTimeUtc gives the count of 100-nanosecond ticks since 1601-01-01 as a long.
            ldate = modDate.ToFileTimeUtc();
            return true;
        }

        long IAcMenuPackage.PartModifiedDate(string partname)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackageInterop.IAcMenuPackage.PartModifiedDate()");
            }

            if (!IsOpen()) 
            {
                throw new IOException("MenuPackageInterop.IAcMenuPackage.PartModifiedDate(), package not open");
            }

            // MenuPackage.PartModifiedDate throws IOException for a part with no stamp, so this
            // call fails where TryGetPartModifiedDate returns false.
            return _menuPackage.PartModifiedDate(partname).ToFileTimeUtc();
        }

        System.Runtime.InteropServices.ComTypes.IStream
        IAcMenuPackage.GetPartStreamForRead(string partname)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackageInterop.IAcMenuPackage.GetPartStreamForRead()");
            }

            // A closed package yields null here rather than an exception.
            if (!IsOpen()) 
            { 
                return null; 
            }

            Stream managedStream = null;
            ManagedIStream unmanagedStream = null;

            try
            {
                managedStream = _menuPackage.GetPartStreamForRead(partname);
                unmanagedStream = new ManagedIStream(managedStream);
            }
            catch (Exception)
            {
                unmanagedStream = null;
                // Any failure, including one in the wrapper constructor, closes the managed stream
                // so the part is not left open, and the caller gets null.
                if (managedStream != null)
                {
                    managedStream.Close();
                }
                managedStream = null;
            }

            return unmanagedStream;
        }

        System.Runtime.InteropServices.ComTypes.IStream
        IAcMenuPackage.GetPartStreamForWrite(string partname, bool bCreateIfNotFound)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackageInterop.IAcMenuPackage.GetPartStreamForWrite()");
            }

            if (!IsOpen()) 
            { 
                return null; 
            }

            Stream managedStream = null;
            ManagedIStream unmanagedStream = null;

            try
            {
                // With bCreateIfNotFound a missing part is created with a content type chosen by
                // its extension; an existing part is truncated, so what is written replaces it.
                managedStream = _menuPackage.GetPartStreamForWrite(partname, bCreateIfNotFound);
                unmanagedStream = new ManagedIStream(managedStream);
            }
            catch (Exception)
            {
                unmanagedStream = null;
                if (managedStream != null)
                {
                    managedStream.Close();
                }
                managedStream = null;
            }

            return unmanagedStream;
        }

        ushort IAcMenuPackage.GetImageType(string imgMoniker)
        {
            // The enum values 0 to 3 fit in a ushort; the alias names share those values.
            return (ushort)MenuPackage.GetImageType(imgMoniker);
        }

        // Management methods
        //
        internal MenuPackageInterop()
        {
            _menuPackage = null;
        }

        internal bool IsOpen()
        {
            // Both checks are needed: the field can hold a MenuPackage whose own open failed.
            return _menuPackage != null && _menuPackage.IsOpen;
        }
    }
}
