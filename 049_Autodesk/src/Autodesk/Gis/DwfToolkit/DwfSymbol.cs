using System;
using System.Runtime.InteropServices;
using System.Globalization;
using System.IO;

namespace Autodesk.Gis.DwfToolkit
{
    //
    // Summary:
    //     Defines a Dwf symbol.
    //
    public class DwfSymbol
    {
        /// <summary>
        /// Null until a constructor stores a native symbol. FromCopy and GetInnerSymbol hand this
        /// pointer on as is.
        /// </summary>
        private unsafe DwfSymbolToolkit.Symbol* m_pInner = null;

        //supported image file extensions
        public static String PNG_EXTENSION="";
        public static String JPG_EXTENSION="";
        public static String JPEG_EXTENSION="";
        public static String BMP_EXTENSION="";
        public static String DIB_EXTENSION="";

        //
        // Summary:
        //     Initializes a new instance of the DwfSymbol class with a name, a buffer where we store a dwf package for the symbol, the size of the buffer
        public unsafe DwfSymbol(String pSymbolName, void* pBuffer, UInt64 dataSize)
        {
            // The native string is released with ati once the symbol is constructed, so the symbol
            // must not need it after atf returns.
            char* szSymbolName = Module1.agh(pSymbolName);
            // Reserves 64 bytes for the native Symbol before it is constructed in place.
            DwfSymbolToolkit.Symbol* pMem = (DwfSymbolToolkit.Symbol*)Module1.@new(64UL);
            DwfSymbolToolkit.Symbol* pSymbol = null;
            bool constructed = false;
            // If atf throws, constructed stays false and the finally block frees the 64-byte
            // block, so the exception does not leak it.
            try
            {
                if (pMem != null)
                {
                    pSymbol = Module1.atf(pMem, szSymbolName, pBuffer, dataSize);
                }
                constructed = true;
            }
            finally
            {
                // Only reached on an exception. On success the memory now belongs to the symbol in
                // m_pInner.
                if (!constructed)
                {
                    Module1.delete(pMem);
                }
            }
            // If the allocation returned null, this stores null, and later member calls then pass
            // a null symbol.
            m_pInner = pSymbol;
            Module1.ati(szSymbolName);
        }

        //
        // Summary:
        //     Initializes a new instance of the DwfSymbol class with a pointer to an inner Symbol.
        public unsafe DwfSymbol(DwfSymbolToolkit.Symbol* pInner)
        {
            // Wraps an existing native symbol without copying it. The caller decides who owns the
            // pointer.
            m_pInner = pInner;
        }

        //creates a new DwfSymbol
        public unsafe DwfSymbol()
        {
            // Same in-place construction as the named constructor, but with no name or buffer.
            DwfSymbolToolkit.Symbol* pMem = (DwfSymbolToolkit.Symbol*)Module1.@new(64UL);
            DwfSymbolToolkit.Symbol* pSymbol = null;
            bool constructed = false;
            try
            {
                if (pMem != null)
                {
                    pSymbol = Module1.atf(pMem);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    Module1.delete(pMem);
                }
            }
            m_pInner = pSymbol;
        }

        //copy constructor for DwfSymbol
        //
        public static unsafe DwfSymbol FromCopy(DwfSymbol pOrigDwfSymbol)
        {
            DwfSymbol dwfSym = null;
            // pOrigDwfSymbol must not be null. Its inner pointer is read directly.
            DwfSymbolToolkit.Symbol* copy = Module1.asn(pOrigDwfSymbol.m_pInner);
            // Returns null rather than throwing when asn gives no copy.
            if (copy != null)
            {
               dwfSym = new DwfSymbol(copy);
            }
            return dwfSym;
        }
        

        //static method used to check image file before loading a symbol
        [return: MarshalAs(UnmanagedType.U1)]
	    public static bool IsSupportedImageFile(System.String pFilename)
	    {
            // GetExtension keeps the leading dot and ToLower uses the invariant culture, so
            // "A.PNG" and "a.png" compare the same.
            String pImgExt = System.IO.Path.GetExtension(pFilename).ToLower(CultureInfo.InvariantCulture);
		    // The extension must match one of the static fields exactly. These fields are public
		    // and can be changed at run time.
		    return (pImgExt.Equals(PNG_EXTENSION) || pImgExt.Equals(JPG_EXTENSION) || pImgExt.Equals(JPEG_EXTENSION) || pImgExt.Equals(BMP_EXTENSION) || pImgExt.Equals(DIB_EXTENSION) ? true : false);
	    }
    
        //
        // Summary:
        //     Gets or sets the symbol name. Valid characters are 1-9, a-z, A-Z, -, and _.
        //Description:
        //       Returns the symbol instance name, for id purpose.        
        public unsafe System.String Name
        {
            get
            {
                return Module1.agl(Module1.ate(m_pInner));
            }
            set
            {
                // Each set converts the value, passes it in, and frees the converted string right
                // after the call.
                char* szSymbolName = Module1.agh(value);
                Module1.atd(m_pInner, szSymbolName);
                Module1.ati(szSymbolName);
            }
        }

        //Summary:
        //     Gets and sets the description field of the symbol.
        //Description:
        //       Returns the symbol instance description
        public unsafe String Description
        {
            get
            {
                return Module1.agl(Module1.atc(m_pInner));
            }
            set
            {
                char* szSymbolDesc = Module1.agh(value);
                Module1.atb(m_pInner, szSymbolDesc);
                Module1.ati(szSymbolDesc);
            }
        }

        //
        // Summary:
        //     Gets and the x-offset from the origin of the symbol's bounding box in instance-unit scaled units.
        //x-Offset from the origin of the symbol's bounding box (scaled in instance-unit scaled units).
        public unsafe double XOffset
        {
            get
            {
                // The offset is read from the native symbol on every access and is not cached
                // here.
                return Module1.ata(m_pInner);
            }
            set
            {
                Module1.asy(m_pInner, value);
            }
        }

        //Summary:
        //      Gets and the y-offset from the origin of the symbol's bounding box in instance-unit scaled units.
        //y-offset from the origin of the symbol's bounding box (scaled in instance-unit scaled units)
        public unsafe double YOffset
        {
            get
            {
                return Module1.asz(m_pInner);
            }
            set
            {
                Module1.asx(m_pInner, value);
            }
        }

        //
        // Summary:
        //: Returns the symbol source filename.
        public unsafe string Filename
        {
            get
            {
                // Read only; there is no setter for the source filename here.
                return Module1.agl(Module1.asw(m_pInner));
            }
        }

        //
        // Summary:
        //    Gets and sets the thumbnail image filename if there is one. Value is just the image file name, no path.
        //: Returns the symbol thumbnail file.
        public unsafe string ThumbnailFilename
        {
            get
            {
                return Module1.agl(Module1.asv(m_pInner));
            }
            set
            {
                // The value should be a bare file name without a path.
                char* szThumbnail = Module1.agh(value);
                Module1.asu(m_pInner, szThumbnail);
                Module1.ati(szThumbnail);
            }
        }

        //
        // Summary:
        //     Should be called before changing symbol's parameters
        //Description:
        //       Puts the symbol in edit state for properties changing.
        public unsafe void StartEdit()
        {
            // Call this before the property setters and pair it with EndEdit, which commits the
            // changes.
            Module1.ast(m_pInner);
        }

        //
        // Summary:
        //     Should be called to end changing symbol's parameters, commits the changes    
        //Description:
        //       Ends the symbol edit state, commits any changes since StartEdit()
        public unsafe void EndEdit()
        {
            Module1.asr(m_pInner);
        }

        // 
        // Summary:
        //   Helper method to retrieve the internal symbol object.
        //Description:
        //   Gets the actual Symbol to be stored in the DWF
        public unsafe DwfSymbolToolkit.Symbol* GetInnerSymbol()
        {
            return m_pInner;
        }
    }
    //endof class DwfSymbol
}
