using System;
using System.Runtime.InteropServices;

namespace Renritor.License
{
    /// <summary>The product's licensed features.</summary>
    public enum FeatureName
    {
        Client,
        Web
    }

    internal partial class LicenseUtilities
    {
        /// <summary>Borrows a licence of the feature through the native bridge; null when refused.</summary>
        internal static unsafe NativeLicenseHandle* Create(FeatureName featureName)
        {
            return Module1.BorrowLicense((int)featureName);
        }
    }

    public partial class TBLicense
    {
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        private delegate void NativeCallback();

        /// <summary>
        /// Hands the licence manager the callbacks that raise the quit, serial-number and
        /// product-info events; the delegates are pinned until the licence is released.
        /// </summary>
        private unsafe void SetCallbacks()
        {
            NativeCallback appQuit = delegate { Raise(AppQuitHandler); };
            NativeCallback serialNumber = delegate { Raise(SNUpdateHandler); };
            NativeCallback productInfo = delegate { Raise(ProductInfoUpdateHandler); };
            gchSetAppQuit = GCHandle.Alloc(appQuit);
            gchSetSerialNumber = GCHandle.Alloc(serialNumber);
            gchSetProductInfo = GCHandle.Alloc(productInfo);
            Module1.SetCallbacks(adlmLicense,
                Marshal.GetFunctionPointerForDelegate(appQuit),
                Marshal.GetFunctionPointerForDelegate(serialNumber),
                Marshal.GetFunctionPointerForDelegate(productInfo));
            OnLicenseBorrowed();
        }

        /// <summary>Returns the licence to the licence manager once and frees the callbacks.</summary>
        private unsafe void ReleaseLicense()
        {
            lock (lockObject)
            {
                if (adlmLicense == null)
                    return;
                Module1.ReturnLicense(adlmLicense);
                adlmLicense = null;
                foreach (GCHandle handle in new[] { gchSetAppQuit, gchSetSerialNumber, gchSetProductInfo })
                {
                    if (handle.IsAllocated)
                        handle.Free();
                }
            }
            OnLicenseReturned();
        }

        private void Raise(EventHandler handler)
        {
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}
