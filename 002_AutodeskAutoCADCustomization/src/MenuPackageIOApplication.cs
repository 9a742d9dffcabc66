using System;
using Autodesk.AutoCAD.Customization.Interop;
using System.Runtime.InteropServices;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// This class allow setting up the MenuPackageIO object in AcCui.dll
    /// which allows it to get accessed within AutoCAD itself.
    /// </summary>
    internal sealed class MenuPackageIOApplication : Autodesk.AutoCAD.Runtime.IExtensionApplication
    {
        // Unmanaged functions
		[DllImport("kernel32.dll")]
		static extern IntPtr GetModuleHandle(string dllname);
		[DllImport("kernel32.dll")]
		static extern IntPtr GetProcAddress(IntPtr hModule, string procname);

		// Managed delegate
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		delegate void SetMenuPackageDelegate(IntPtr p);

		/// <summary>
		/// Gets the managed delegate
		/// </summary>
		/// <returns>the delegate</returns>
        SetMenuPackageDelegate GetDelegate()
		{
			// A null name returns the handle of the host process's executable, so the export must
			// live in the host program itself, not in a loaded DLL.
			IntPtr moduleHandle	= GetModuleHandle(null);
			if (moduleHandle == IntPtr.Zero)
				throw new Exception("MenuPackageIOApplication.GetDelegate(), unable to obtain module handle");
			IntPtr procAddress = GetProcAddress(moduleHandle, "acadiSetMenuPackageInterface");
			if (procAddress == IntPtr.Zero)
				throw new Exception("MenuPackageIOApplication.GetDelegate(), unable to obtain proc address");
			// The export is called with the cdecl convention declared on SetMenuPackageDelegate;
			// the signature must match the native function.
			SetMenuPackageDelegate del = (SetMenuPackageDelegate)Marshal.GetDelegateForFunctionPointer(procAddress, typeof(SetMenuPackageDelegate));
			if (del == null)
				throw new Exception("MenuPackageIOApplication.GetDelegate(), unable to get delegate");
			return del;
		}

		// IExtensionApplication
		void Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize()
		{
			// Get the delegate to the unmanaged static
			SetMenuPackageDelegate del = this.GetDelegate();
			if (del == null)
				return;
			// Pass a reference to our object
			MenuPackageInterop mpi = new MenuPackageInterop();
			// Hands the host a COM interface pointer for IAcMenuPackage. The host then reaches
			// this managed object through that interface.
			del(Marshal.GetComInterfaceForObject(mpi, typeof(IAcMenuPackage)));
		}

		// IExtensionApplication
		void Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate()
		{
			// Get the delegate to the unmanaged static
			SetMenuPackageDelegate del = this.GetDelegate();
			if (del == null)
				return;
			// Remove reference
			del(IntPtr.Zero);
		}
    }
}
