// Stand-in for the native licensing bridge of Renritor.License (153): the native half of the
// mixed-mode assembly (its Module1 functions and the licence handle type) over the licence
// manager, which is not here. It ALWAYS refuses: no licence is ever borrowed, whatever the
// feature, key, setting or date. It is compiled into Renritor.License, as the native half was.
using System;

namespace Renritor.License
{
    /// <summary>The licence manager's handle of a borrowed licence (opaque).</summary>
    public struct NativeLicenseHandle
    {
        private IntPtr feature;
    }
}

internal static unsafe class Module1
{
    /// <summary>Borrows a licence of the feature; the stand-in refuses, so the handle is always null.</summary>
    internal static Renritor.License.NativeLicenseHandle* BorrowLicense(int feature)
    {
        return null;
    }

    /// <summary>The product name of a borrowed licence (none can be borrowed here).</summary>
    internal static char* pj(Renritor.License.NativeLicenseHandle* license)
    {
        throw new InvalidOperationException("No licence is borrowed.");
    }

    /// <summary>Hands the licence manager the functions it calls back (none can be borrowed here).</summary>
    internal static void SetCallbacks(Renritor.License.NativeLicenseHandle* license, IntPtr appQuit, IntPtr serialNumber, IntPtr productInfo)
    {
        throw new InvalidOperationException("No licence is borrowed.");
    }

    /// <summary>Returns a borrowed licence (none can be borrowed here).</summary>
    internal static void ReturnLicense(Renritor.License.NativeLicenseHandle* license)
    {
        throw new InvalidOperationException("No licence is borrowed.");
    }
}
