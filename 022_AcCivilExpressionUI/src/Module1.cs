/*
 * Feeds the expression readers and the evaluator context with native values: a reader steps
 * through rows with FdoIReader_ReadNext and, for each row, ReadValue checks for null and then
 * calls the typed getter chosen by the stored result type, boxing the value as an object. The
 * evaluator context passes viewport zooms straight to native code and hands its coordinate-system
 * pointers back to native code to be freed. The Windows calls at the end are plain user32 imports.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

// The native side of the expression utilities: the native types their pointers point at and the
// native functions they call (the feature reader of the native feature data library, the coordinate
// system name lists, the CAD window and help-file queries, the Windows window calls). Their code lives
// in native libraries that are not here, so these are declarations only.
namespace std
{
	/// <summary>
	/// These empty structs, given a size of one byte, serve only as the types that native pointers
	/// point at; managed code never reads through them.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 1)] internal struct CoordSystemNameList { }
	[StructLayout(LayoutKind.Sequential, Size = 1)] internal struct DestinationCsName { }
}

[StructLayout(LayoutKind.Sequential, Size = 1)] internal struct FdoIReader { }
[StructLayout(LayoutKind.Sequential, Size = 1)] internal struct WindowHandle { }
[StructLayout(LayoutKind.Sequential, Size = 1)] internal struct ConversionFunctions { }

/// <summary>The native feature data library's data types, in its numbering.</summary>
internal enum FdoDataType
{
	/// <summary>
	/// Members take the values 0 to 11 in declaration order, so moving or inserting one changes
	/// which native type each value matches.
	/// </summary>
	FdoDataType_Boolean, FdoDataType_Byte, FdoDataType_DateTime, FdoDataType_Decimal, FdoDataType_Double,
	FdoDataType_Int16, FdoDataType_Int32, FdoDataType_Int64, FdoDataType_Single, FdoDataType_String,
	FdoDataType_BLOB, FdoDataType_CLOB
}

internal static unsafe class Module1
{
	/// <summary>
	/// Native booleans come back as bytes here; callers treat any nonzero byte as true.
	/// </summary>
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern byte FdoIReader_ReadNext(FdoIReader* reader);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern void FdoIReader_Close(FdoIReader* reader);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern byte FdoIReader_IsNull(FdoIReader* reader, char* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern byte FdoIReader_GetBoolean(FdoIReader* reader, char* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern byte FdoIReader_GetByte(FdoIReader* reader, char* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern double FdoIReader_GetDouble(FdoIReader* reader, char* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern short FdoIReader_GetInt16(FdoIReader* reader, char* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern int FdoIReader_GetInt32(FdoIReader* reader, char* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern long FdoIReader_GetInt64(FdoIReader* reader, char* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern float FdoIReader_GetSingle(FdoIReader* reader, char* name);
	/// <summary>
	/// The string result is a raw pointer into native memory.
	/// </summary>
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern char* FdoIReader_GetString(FdoIReader* reader, char* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern ulong CsNameLength(std.DestinationCsName* name);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern char* CsNameChars(std.DestinationCsName* name);
	/// <summary>
	/// Releases both the name list and the destination name in one call.
	/// </summary>
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern void FreeCoordSystemStuff(std.CoordSystemNameList* names, std.DestinationCsName* destination);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern char* HelpFilePath();
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern int ZoomCurViewport(double centerX, double centerY, double width, double height);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern WindowHandle* adsw_quadatorDocWnd();
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern void FdoStringPCopyFrom(FdoStringP* destination, FdoStringP* source);
	[SuppressUnmanagedCodeSecurity, MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
	public static extern void FdoStringPRelease(FdoStringP* value);

	[DllImport("user32.dll")]
	public static extern int UpdateWindow(WindowHandle* hWnd);
	/// <summary>
	/// Under Win32, a null rect invalidates the whole client area, and a nonzero erase also clears
	/// the background.
	/// </summary>
	[DllImport("user32.dll")]
	public static extern int InvalidateRect(WindowHandle* hWnd, void* rect, int erase);
	/// <summary>
	/// SetFocus returns the window that had the focus before, or null.
	/// </summary>
	[DllImport("user32.dll")]
	public static extern WindowHandle* SetFocus(WindowHandle* hWnd);
}

namespace AcCivilExpressionUI
{


	internal unsafe partial class BelretecSimpleReaderDataImpl
	{
		[return: MarshalAs(UnmanagedType.U1)]
		public virtual bool ReadNext()
		{
			return Module1.FdoIReader_ReadNext(this.mReader) != 0;
		}

		/// <summary>The current value of the property, typed by the result type; null for a null value.</summary>
		public virtual object ReadValue()
		{
			// The property name is turned into a native string once and used for both the null
			// test and the typed read.
			char* name = this.mPropName.ToUnmanagedString();
			// The null test comes first, so a typed getter is never called on a null value.
			if (Module1.FdoIReader_IsNull(this.mReader, name) != 0)
				return null;
			switch (this.mFdoTypeResult)
			{
				case FdoDataType.FdoDataType_Boolean: return Module1.FdoIReader_GetBoolean(this.mReader, name) != 0;
				case FdoDataType.FdoDataType_Byte: return Module1.FdoIReader_GetByte(this.mReader, name);
				// Decimal shares the double getter, so decimal values come back as double;
				// DateTime, BLOB and CLOB have no case and end at the final return null, the same
				// as a null value.
				case FdoDataType.FdoDataType_Decimal:
				case FdoDataType.FdoDataType_Double: return Module1.FdoIReader_GetDouble(this.mReader, name);
				case FdoDataType.FdoDataType_Int16: return Module1.FdoIReader_GetInt16(this.mReader, name);
				case FdoDataType.FdoDataType_Int32: return Module1.FdoIReader_GetInt32(this.mReader, name);
				case FdoDataType.FdoDataType_Int64: return Module1.FdoIReader_GetInt64(this.mReader, name);
				case FdoDataType.FdoDataType_Single: return Module1.FdoIReader_GetSingle(this.mReader, name);
				// The native string pointer is wrapped in a StringHolder and returned as its
				// managed string.
				case FdoDataType.FdoDataType_String: return new StringHolder(Module1.FdoIReader_GetString(this.mReader, name)).NewManagedString;
			}
			return null;
		}

		public virtual void Close()
		{
			// A null reader is skipped, so Close can run on an object that never got one.
			if (this.mReader != null)
				Module1.FdoIReader_Close(this.mReader);
		}
	}

	internal partial class AcCivilSimpleFeatReaderDataImpl
	{
		/// <summary>Reads the distinct values of one property; nothing is read yet.</summary>
		unsafe internal AcCivilSimpleFeatReaderDataImpl(FdoIReader* reader, string propName) : base(reader, propName)
		{
			this.mCachedDistObjects = new Hashtable();
			this.mCachedObjects = new ArrayList();
			// Both caches start empty and mIdx starts at -1, so nothing is cached before the first
			// read.
			this.mIdx = -1;
		}
	}

	public unsafe partial class BelretecEvaluatorContextImp
	{
		private ConversionFunctions* mGetConverter;
		private ConversionFunctions* mConvPoint;
		private ConversionFunctions* mFreeConv;

		[return: MarshalAs(UnmanagedType.U1)]
		internal static bool ZoomCurViewport(double centerX, double centerY, double width, double height)
		{
			// The native int result becomes true for any nonzero value.
			return Module1.ZoomCurViewport(centerX, centerY, width, height) != 0;
		}

		private void freeCSStuff()
		{
			Module1.FreeCoordSystemStuff(this.mCSnames, this.mDstcsname);
			// The fields are set to null after the native free so they no longer hold pointers to
			// freed memory.
			this.mCSnames = null;
			this.mDstcsname = null;
		}
	}
}
