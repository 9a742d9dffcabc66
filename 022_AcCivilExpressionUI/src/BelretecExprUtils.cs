/*
 * Support types for an FDO expression-editor evaluator that moves values between managed code and
 * native memory. Resources lazily builds one shared ResourceManager and hands back the lookup key
 * itself when a lookup throws. StringHolder holds text either as a managed string or as an HGlobal
 * buffer, and frees that buffer on Dispose or finalization. A reader subclass narrows a base
 * reader to distinct non-null values, caching them in order so ReadValue can return the current
 * one. BelretecEvaluatorContextImp answers editor queries and fills a capability's defined spatial
 * operations from the provider-name prefix; the structs at the end fix the byte sizes of native
 * values.
 */
using System;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Reflection;
using System.Globalization;
using System.Resources;
using System.Collections;

using Microsoft.VisualC;

using Autodesk.Gis.UI.ExpressionEditor;
using OSGeo.FDO.Connections;

using OSGeo.FDO.Schema;

using OSGeo.FDO.Expression;

using OSGeo.FDO.Filter;

using ADMODEL = Autodesk.AutoCAD.DatabaseServices;

namespace AcCivilExpressionUI
{
	/// <summary>
	/// Static string lookup shared by the whole assembly: one ResourceManager plus one culture used
	/// by the overloads that take no culture.
	/// </summary>
	internal class Resources
	{
		public static ResourceManager ResManager
		{
			get
			{
				// The manager is created on first read of this property, and every GetString
				// overload reaches it through here.
				if (object.ReferenceEquals(Resources.mResourceMan, null))
				{
					Resources.mResourceMan = new ResourceManager("AcCivilExpressionUI", Assembly.GetExecutingAssembly());
					// The culture is captured from the current thread only when the manager is
					// created. A culture set through ResCulture before this first read is
					// overwritten here, so set ResCulture after ResManager has been touched.
					Resources.mResourceCulture = Thread.CurrentThread.CurrentCulture;
				}
				return Resources.mResourceMan;
			}
		}

		public static CultureInfo ResCulture
		{
			get
			{
				return Resources.mResourceCulture;
			}
			set
			{
				Resources.mResourceCulture = value;
			}
		}

		/// <summary>
		/// Prefixes a newline to the looked-up text. If GetString returns null for an unknown key,
		/// the concatenation still succeeds and the result is just "\n"; only a thrown exception
		/// gives back the bare name.
		/// </summary>
		public static string GetStringCmds(string name)
		{
			string result;
			try
			{
				result = "\n" + Resources.ResManager.GetString(name, Resources.mResourceCulture);
			}
			catch (Exception)
			{
				// On failure the key stands in for the text, and it carries no leading newline in
				// this case.
				result = name;
			}
			return result;
		}

		/// <summary>
		/// Same fallback as GetString(name) but with a caller-chosen culture that does not change
		/// the stored ResCulture.
		/// </summary>
		public static string GetString(string name, CultureInfo resCulture)
		{
			string result;
			try
			{
				result = Resources.ResManager.GetString(name, resCulture);
			}
			catch (Exception)
			{
				result = name;
			}
			return result;
		}

		public static string GetString(string name)
		{
			string result;
			try
			{
				result = Resources.ResManager.GetString(name, Resources.mResourceCulture);
			}
			catch (Exception)
			{
				result = name;
			}
			return result;
		}

		private static ResourceManager mResourceMan = null;

		private static CultureInfo mResourceCulture;
	}

	/// <summary>
	/// Wraps a raw window handle so it can be passed wherever Windows Forms asks for an
	/// IWin32Window; the handle is stored as given and never checked or released.
	/// </summary>
	internal class WindowWrapper : IWin32Window
	{
		public WindowWrapper(IntPtr handle)
		{
			this._hwnd = handle;
		}

		public virtual IntPtr Handle
		{
			get { return this._hwnd; }
		}

		private IntPtr _hwnd;
	}

	/// <summary>
	/// Holds one string in one of two forms: a managed string, or a native UTF-16 buffer allocated
	/// with AllocHGlobal/StringToHGlobalUni. The holder owns that buffer, and every path that
	/// replaces or disposes it calls FreeHGlobal first.
	/// </summary>
	internal unsafe class StringHolder : IDisposable
	{
		/// <summary>
		/// Copies the native text at once with PtrToStringUni, reading up to the first null char.
		/// The holder does not take ownership of strVal, so the caller still frees it.
		/// </summary>
		public StringHolder(char* strVal)
		{
			this.mUnManagedString = null;
			IntPtr ptr = new IntPtr((void*)strVal);
			this.mManagedString = Marshal.PtrToStringUni(ptr);
		}

		public StringHolder(string strVal)
		{
			this.mManagedString = strVal;
			this.mUnManagedString = null;
		}

		~StringHolder()
		{
			this.Dispose(false);
		}

		private void freeMemory()
		{
			if (this.mUnManagedString != null)
			{
				Marshal.FreeHGlobal(new IntPtr(this.mUnManagedString));
			}
			this.mUnManagedString = null;
		}

		/// <summary>
		/// Converting to char* goes through ToUnmanaged, not ToUnmanagedString, so the result is a
		/// fresh empty buffer and the held managed text is dropped.
		/// </summary>
		public static implicit operator char*(StringHolder holder)
		{
			return holder.ToUnmanaged();
		}

		public static implicit operator string(StringHolder holder)
		{
			return holder.ToManaged();
		}

		/// <summary>
		/// Same as ToManaged. When the holder was built from a pointer, it returns the copy made in
		/// the constructor.
		/// </summary>
		public string NewManagedString
		{
			get
			{
				return this.ToManaged();
			}
		}

		/// <summary>
		/// Hands out a writable output buffer. Any earlier buffer is freed first, so a pointer from
		/// a previous call must not be used afterwards. 512 bytes hold 256 UTF-16 chars, so a
		/// native writer has room for 255 chars plus the terminator. The usual order is
		/// ToUnmanaged, then the native fill, then ToManaged.
		/// </summary>
		public unsafe char* ToUnmanaged()
		{
			if (this.mUnManagedString != null)
			{
				Marshal.FreeHGlobal(new IntPtr(this.mUnManagedString));
			}
			this.mUnManagedString = (char*)Marshal.AllocHGlobal(512).ToPointer();
			// Clearing the managed string forces the next ToManaged to read back whatever was
			// written into the new buffer.
			this.mManagedString = null;
			return this.mUnManagedString;
		}

		/// <summary>
		/// Copies the managed text into native memory only once. Later calls return the same
		/// pointer, and the result is null when the holder has neither form.
		/// </summary>
		public unsafe char* ToUnmanagedString()
		{
			if (this.mUnManagedString == null && this.mManagedString != null)
			{
				this.mUnManagedString = (char*)Marshal.StringToHGlobalUni(this.mManagedString).ToPointer();
			}
			return this.mUnManagedString;
		}

		/// <summary>
		/// Prefers the cached managed string and only decodes the native buffer when no managed
		/// form exists. The decoded result is cached, so later writes to the buffer are not seen.
		/// </summary>
		public unsafe string ToManaged()
		{
			if (this.mManagedString == null)
			{
				if (this.mUnManagedString != null)
				{
					this.mManagedString = Marshal.PtrToStringUni(new IntPtr(this.mUnManagedString));
				}
			}
			return this.mManagedString;
		}

		/// <summary>
		/// Both branches free the buffer and null the pointer, so repeated Dispose calls are
		/// harmless. mManagedString is kept, so ToManaged still returns any managed text after
		/// disposal.
		/// </summary>
		protected unsafe virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				if (this.mUnManagedString != null)
				{
					Marshal.FreeHGlobal(new IntPtr(this.mUnManagedString));
				}
				this.mUnManagedString = null;
				return;
			}
			this.freeMemory();
		}

		public void Dispose()
		{
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}

		private string mManagedString;

		private unsafe char* mUnManagedString;
	}


	internal class BelretecExpressionUtils
	{
		private BelretecExpressionUtils()
		{
		}

		/// <summary>
		/// Maps the ten listed FDO scalar types one to one. Every other value, including
		/// FdoDataType_BLOB itself, falls through to DataType_BLOB.
		/// </summary>
		internal static DataType FdoDataTypeToManagedType(FdoDataType dataType)
		{
			switch (dataType)
			{
				case FdoDataType.FdoDataType_Boolean:
					return DataType.DataType_Boolean;

				case FdoDataType.FdoDataType_Byte:
					return DataType.DataType_Byte;

				case FdoDataType.FdoDataType_DateTime:
					return DataType.DataType_DateTime;

				case FdoDataType.FdoDataType_Decimal:
					return DataType.DataType_Decimal;

				case FdoDataType.FdoDataType_Double:
					return DataType.DataType_Double;

				case FdoDataType.FdoDataType_Int16:
					return DataType.DataType_Int16;

				case FdoDataType.FdoDataType_Int32:
					return DataType.DataType_Int32;

				case FdoDataType.FdoDataType_Int64:
					return DataType.DataType_Int64;

				case FdoDataType.FdoDataType_Single:
					return DataType.DataType_Single;

				case FdoDataType.FdoDataType_String:
					return DataType.DataType_String;
			}
			return DataType.DataType_BLOB;
		}
	}

	internal unsafe partial class BelretecSimpleReaderDataImpl : ISimpleDataReader, IDisposable
	{
		/// <summary>
		/// Stores the native reader pointer without copying it. The result type starts as BLOB
		/// until FdoTypeResult is set, which matches the fallback in FdoDataTypeToManagedType.
		/// </summary>
		unsafe protected BelretecSimpleReaderDataImpl(FdoIReader* reader, string propName)
		{
			this.mPropName = new StringHolder(propName);
			this.mReader = reader;
			this.mFdoTypeResult = FdoDataType.FdoDataType_BLOB;
		}

		~BelretecSimpleReaderDataImpl()
		{
			this.Dispose(false);
		}

		protected FdoDataType FdoTypeResult
		{
			get
			{
				return this.mFdoTypeResult;
			}
			set
			{
				this.mFdoTypeResult = value;
			}
		}

		private void Destroy()
		{
			this.Close();
		}

		/// <summary>
		/// Both the explicit and the finalizer path end in Close, because Destroy only forwards to
		/// it.
		/// </summary>
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				this.Close();
				return;
			}
			this.Destroy();
		}

		public void Dispose()
		{
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}

		unsafe private FdoIReader* mReader;

		private FdoDataType mFdoTypeResult;

		private StringHolder mPropName;
	}

	internal partial class AcCivilSimpleFeatReaderDataImpl : BelretecSimpleReaderDataImpl
	{
		/// <summary>
		/// Advances until the base reader yields a value that is neither null nor already cached,
		/// then appends it and moves mIdx to it. For base values A, A, null, B: the first call
		/// caches A, the second skips A and null and caches B, and the third exhausts the rows and
		/// returns false.
		/// </summary>
		[return: MarshalAs(UnmanagedType.U1)]
		public override bool ReadNext()
		{
			bool hasRow = base.ReadNext();
			if (hasRow)
			{
				object value;
				do
				{
					value = base.ReadValue();
					// Contains on the list uses Equals. Because of this check, the Hashtable never
					// receives a key twice, and Add on a duplicate key would throw.
					if (value != null && !this.mCachedObjects.Contains(value))
					{
						this.mCachedDistObjects.Add(value, new object());
						this.mCachedObjects.Add(value);
						if (hasRow)
						{
							this.mIdx++;
						}
						break;
					}
					hasRow = base.ReadNext();
				}
				while (hasRow);
			}
			return hasRow;
		}

		/// <summary>
		/// Returns the value cached by the last successful ReadNext. While mIdx is -1 there is no
		/// current value, and null is returned.
		/// </summary>
		public override object ReadValue()
		{
			object result;
			if (this.mIdx == -1)
			{
				result = null;
			}
			else
			{
				result = this.mCachedObjects[this.mIdx];
			}
			return result;
		}

		/// <summary>
		/// Keys are the distinct values seen so far; the placeholder object values are never read
		/// in this class.
		/// </summary>
		private Hashtable mCachedDistObjects;

		/// <summary>
		/// Distinct values in first-seen order; mIdx indexes into this list.
		/// </summary>
		private ArrayList mCachedObjects;

		private int mIdx;
	}


  public partial class BelretecEvaluatorContextImp : EvaluatorContextBase
  {
    /// <summary>
    /// The converter and coordinate-system pointers start null so cleanup can tell what was
    /// allocated. If an allocation in the try block throws, the flag stays false and the base is
    /// disposed before the exception leaves the constructor.
    /// </summary>
    unsafe public BelretecEvaluatorContextImp()
    {
      this.mGetConverter = null;
      this.mConvPoint = null;
      this.mFreeConv = null;
      this.mCSnames = null;
      this.mDstcsname = null;
      bool constructed = false;
      try
      {
        this.mGeometryPropName = new StringHolder("DUMMYGEOM");
        this.mCachedConnections = new Hashtable();
        this.mConvertors = new ArrayList();
        constructed = true;
      }
      finally
      {
        if (!constructed)
        {
          base.Dispose(true);
        }
      }
    }

    private void Destroy()
    {
      this.freeCSStuff();
    }

    public override void Preview(string exprVal)
    {
    }

    /// <summary>
    /// Returns an empty string when no destination name exists or its length is zero; otherwise the
    /// native chars are copied into a new managed string.
    /// </summary>
    public override unsafe string ActiveCoordinateSystem
    {
      get
      {
        StringHolder strHolder = new StringHolder("");
        if (this.mDstcsname != null && Module1.CsNameLength(this.mDstcsname) != 0UL)
        {
          strHolder = new StringHolder(Module1.CsNameChars(this.mDstcsname));
        }
        return strHolder.NewManagedString;
      }
    }

    /// <summary>
    /// Opens help for the given key and reports true no matter what InvokeHelp does.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public override unsafe bool ShowHelp(string keyVal)
    {
      Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(new StringHolder(Module1.HelpFilePath()).NewManagedString, keyVal);
      return true;
    }

    /// <summary>
    /// Turns two opposite corners into centre, width and height. For (0,0) and (10,4) it passes
    /// centre (5,2), width 10 and height 4; Math.Abs makes the corner order irrelevant.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool ZoomCurViewportWindow(double dX1, double dY1, double dX2, double dY2)
    {
      return ZoomCurViewport((dX1 + dX2) * 0.5, (dY1 + dY2) * 0.5, Math.Abs(dX1 - dX2), Math.Abs(dY1 - dY2));
    }

    /// <summary>
    /// Acts on a single handle in the order update, invalidate, focus. The invalidate call passes a
    /// null rectangle and 1.
    /// </summary>
    unsafe internal void RedrawQuadatorWindow()
    {
      WindowHandle* hWnd = Module1.adsw_quadatorDocWnd();
      Module1.UpdateWindow(hWnd);
      Module1.InvalidateRect(hWnd, null, 1);
      Module1.SetFocus(hWnd);
    }

    /// <summary>
    /// Appends selection definitions for each operation the provider reports, and the provider-name
    /// prefix decides how many. The comparison is case-sensitive, and a null provName throws. With
    /// Intersects, Inside and Within all supported: SDF or SQLite get 8 entries, other non-ODBC,
    /// non-MySQL providers get 12, MySQL gets 5 and ODBC gets 3. Nothing is removed from
    /// DefinedSpatialOperations.
    /// </summary>
    internal void SetSpatialOperations(ExtendedFdoCapability extCap, string provName)
    {
      bool isOdbc = provName.StartsWith("OSGeo.ODBC");
      bool isMySql = provName.StartsWith("OSGeo.MySQL");
      bool isSdf = provName.StartsWith("OSGeo.SDF");
      bool isSqlite = provName.StartsWith("OSGeo.SQLite");
      // This branch is for the full set; ODBC and MySQL get the reduced set in the else branch.
      if (!isOdbc && !isMySql)
      {
        if (extCap.SpatialOperations.Contains(SpatialOperations.SpatialOperations_Intersects))
        {
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Crossing, BoundaryType.Window));
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Crossing, BoundaryType.Polygon));
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Crossing, BoundaryType.Circle));
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Crossing, BoundaryType.Polyline));
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Crossing, BoundaryType.Fence));
        }
        if (extCap.SpatialOperations.Contains(SpatialOperations.SpatialOperations_Inside))
        {
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Inside, BoundaryType.Window));
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Inside, BoundaryType.Circle));
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Inside, BoundaryType.Polygon));
        }
        if (extCap.SpatialOperations.Contains(SpatialOperations.SpatialOperations_Within))
        {
          // SDF and SQLite get no Buffer definitions even when Within is reported.
          if (!isSdf && !isSqlite)
          {
            extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Buffer, BoundaryType.Point));
            extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Buffer, BoundaryType.Line));
            extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Buffer, BoundaryType.Area));
            extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Buffer, BoundaryType.Object));
            return;
          }
        }
      }
      else
      {
        // ODBC and MySQL share the Window-based entries; only MySQL also gets the Fence and Line
        // variants.
        if (extCap.SpatialOperations.Contains(SpatialOperations.SpatialOperations_Intersects))
        {
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Crossing, BoundaryType.Window));
          if (isMySql)
          {
            extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Crossing, BoundaryType.Fence));
          }
        }
        if (extCap.SpatialOperations.Contains(SpatialOperations.SpatialOperations_Inside))
        {
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Inside, BoundaryType.Window));
        }
        if (extCap.SpatialOperations.Contains(SpatialOperations.SpatialOperations_Within))
        {
          extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Buffer, BoundaryType.Object));
          if (isMySql)
          {
            extCap.DefinedSpatialOperations.Add(new SpatialOperationDefinition(SelectionType.Buffer, BoundaryType.Line));
          }
        }
      }
    }

    /// <summary>
    /// The finally blocks make sure the base is disposed even if freeing the coordinate-system data
    /// throws. The return inside the first try still runs base.Dispose(true) before leaving.
    /// </summary>
    protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      if (disposing)
      {
        try
        {
          this.Destroy();
          return;
        }
        finally
        {
          base.Dispose(true);
        }
      }
      // The finalizer path calls freeCSStuff directly; Destroy does the same and nothing more.
      try
      {
        this.freeCSStuff();
      }
      finally
      {
        base.Dispose(false);
      }
    }

    /// <summary>
    /// The constructor creates this table and mConvertors, so they are non-null once construction
    /// has succeeded.
    /// </summary>
    private Hashtable mCachedConnections;

    private StringHolder mGeometryPropName;

    unsafe private std.CoordSystemNameList* mCSnames;

    /// <summary>
    /// Read by ActiveCoordinateSystem, which treats null or an empty name as no active system.
    /// </summary>
    unsafe private std.DestinationCsName* mDstcsname;

    private ArrayList mConvertors;
  }

}

namespace std
{
	/// <summary>
	/// Native value types whose CopyFrom bodies are empty, so a copy through them changes nothing
	/// in the destination.
	/// </summary>
	[MiscellaneousBits(64)]
	[NativeCppClass]
	[DebugInfoInPDB]
	internal struct CppValueBlockA
	{
		[SpecialName]
		unsafe public static void CopyFrom(CppValueBlockA* destination, CppValueBlockA* source)
		{
		}
	}

	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	internal struct CppValueBlockB
	{
		[SpecialName]
		unsafe public static void CopyFrom(CppValueBlockB* destination, CppValueBlockB* source)
		{
		}
	}

	[MiscellaneousBits(64)]
	[DebugInfoInPDB]
	[NativeCppClass]
	internal struct CppValueBlockC
	{
		[SpecialName]
		unsafe public static void CopyFrom(CppValueBlockC* destination, CppValueBlockC* source)
		{
		}
	}
}

/// <summary>
/// The declared Size of 24, not the single 8-byte field, sets how much memory each value occupies.
/// Copying and releasing go through Module1 rather than a managed field copy.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size=24)]
[DebugInfoInPDB]
[NativeCppClass]
[MiscellaneousBits(64)]
internal struct FdoStringP
{
	private long mValue;

	[SpecialName]
	unsafe public static void CopyFrom(FdoStringP* destination, FdoStringP* source)
	{
		Module1.FdoStringPCopyFrom(destination, source);
	}

	[SpecialName]
	unsafe public static void Release(FdoStringP* value)
	{
		Module1.FdoStringPRelease(value);
	}
}

namespace std
{
	[NativeCppClass]
	[MiscellaneousBits(64)]
	[DebugInfoInPDB]
	internal struct CppValueBlockD
	{
		[SpecialName]
		unsafe public static void CopyFrom(CppValueBlockD* destination, CppValueBlockD* source)
		{
		}
	}

	[MiscellaneousBits(64)]
	[NativeCppClass]
	[DebugInfoInPDB]
	internal struct CppValueBlockE
	{
		[SpecialName]
		unsafe public static void CopyFrom(CppValueBlockE* destination, CppValueBlockE* source)
		{
		}
	}
}

/// <summary>
/// The declared Size sets the extent here too: 30 bytes, even though the visible long covers 8. The
/// blocks that follow differ only in that Size.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size=30)]
[MiscellaneousBits(65)]
[NativeCppClass]
[DebugInfoInPDB]
internal struct NativeLongBlock30
{
	private long mValue;
}

[StructLayout(LayoutKind.Sequential, Size=32)]
[DebugInfoInPDB]
[NativeCppClass]
[MiscellaneousBits(65)]
internal struct NativeLongBlock32
{
	private long mValue;
}

[StructLayout(LayoutKind.Sequential, Size=33)]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
[NativeCppClass]
internal struct NativeLongBlock33
{
	private long mValue;
}

[StructLayout(LayoutKind.Sequential, Size=34)]
[NativeCppClass]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
internal struct NativeLongBlock34
{
	private long mValue;
}

[MiscellaneousBits(65)]
[UnsafeValueType]
[NativeCppClass]
[DebugInfoInPDB]
[StructLayout(LayoutKind.Sequential, Size=35)]
internal struct NativeLongBlock35
{
	private long mValue;
}

[StructLayout(LayoutKind.Sequential, Size=36)]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeLongBlock36
{
	private long mValue;
}

[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=37)]
[UnsafeValueType]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
internal struct NativeLongBlock37
{
	private long mValue;
}

[StructLayout(LayoutKind.Sequential, Size=38)]
[UnsafeValueType]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
[NativeCppClass]
internal struct NativeLongBlock38
{
	private long mValue;
}

[NativeCppClass]
[DebugInfoInPDB]
[MiscellaneousBits(65)]
[UnsafeValueType]
[StructLayout(LayoutKind.Sequential, Size=39)]
internal struct NativeLongBlock39
{
	private long mValue;
}

[DebugInfoInPDB]
[MiscellaneousBits(65)]
[UnsafeValueType]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=40)]
internal struct NativeLongBlock40
{
	private long mValue;
}

[MiscellaneousBits(65)]
[UnsafeValueType]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=41)]
[DebugInfoInPDB]
internal struct NativeLongBlock41
{
	private long mValue;
}

[StructLayout(LayoutKind.Sequential, Size=42)]
[UnsafeValueType]
[DebugInfoInPDB]
[NativeCppClass]
[MiscellaneousBits(65)]
internal struct NativeLongBlock42
{
	private long mValue;
}

[UnsafeValueType]
[DebugInfoInPDB]
[NativeCppClass]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size=43)]
internal struct NativeLongBlock43
{
	private long mValue;
}

[NativeCppClass]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size=44)]
[DebugInfoInPDB]
internal struct NativeLongBlock44
{
	private long mValue;
}

[StructLayout(LayoutKind.Sequential, Size=45)]
[NativeCppClass]
[DebugInfoInPDB]
[MiscellaneousBits(65)]
internal struct NativeLongBlock45
{
	private long mValue;
}

[MiscellaneousBits(65)]
[DebugInfoInPDB]
[StructLayout(LayoutKind.Sequential, Size=46)]
[NativeCppClass]
internal struct NativeLongBlock46
{
	private long mValue;
}

[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size=47)]
[NativeCppClass]
[DebugInfoInPDB]
internal struct NativeLongBlock47
{
	private long mValue;
}

[MiscellaneousBits(65)]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=50)]
[DebugInfoInPDB]
internal struct NativeLongBlock50
{
	private long mValue;
}

[StructLayout(LayoutKind.Sequential, Size=53)]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
[NativeCppClass]
internal struct NativeLongBlock53
{
	private long mValue;
}

[NativeCppClass]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
[StructLayout(LayoutKind.Sequential, Size=58)]
internal struct NativeLongBlock58
{
	private long mValue;
}

[DebugInfoInPDB]
[UnsafeValueType]
[NativeCppClass]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size=66)]
internal struct NativeLongBlock66
{
	private long mValue;
}

[DebugInfoInPDB]
[NativeCppClass]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size=69)]
internal struct NativeLongBlock69
{
	private long mValue;
}

[MiscellaneousBits(65)]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=71)]
[DebugInfoInPDB]
internal struct NativeLongBlock71
{
	private long mValue;
}

[DebugInfoInPDB]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size=75)]
[NativeCppClass]
internal struct NativeLongBlock75
{
	private long mValue;
}

[MiscellaneousBits(65)]
[DebugInfoInPDB]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=22)]
internal struct NativeLongBlock22
{
	private long mValue;
}

/// <summary>
/// An int-field variant whose extent likewise comes from Size; NativeIntRecord20 has the same
/// layout but is a separate type.
/// </summary>
[DebugInfoInPDB]
[NativeCppClass]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size=20)]
internal struct NativeIntBlock20
{
	private int mValue;
}

[NativeCppClass]
[DebugInfoInPDB]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size=28)]
internal struct NativeIntBlock28
{
	private int mValue;
}

[MiscellaneousBits(65)]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=12)]
[DebugInfoInPDB]
internal struct NativeIntBlock12
{
	private int mValue;
}

/// <summary>
/// Same 20-byte layout as NativeIntBlock20; the two are distinct types and do not convert into each
/// other implicitly.
/// </summary>
[DebugInfoInPDB]
[MiscellaneousBits(65)]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=20)]
internal struct NativeIntRecord20
{
	private int mValue;
}

[DebugInfoInPDB]
[MiscellaneousBits(65)]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size=28)]
internal struct NativeIntRecord28
{
	private int mValue;
}

[NativeCppClass]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
[StructLayout(LayoutKind.Sequential, Size=36)]
internal struct NativeIntBlock36
{
	private int mValue;
}

[MiscellaneousBits(65)]
[NativeCppClass]
[DebugInfoInPDB]
[StructLayout(LayoutKind.Sequential, Size=44)]
internal struct NativeIntBlock44
{
	private int mValue;
}
