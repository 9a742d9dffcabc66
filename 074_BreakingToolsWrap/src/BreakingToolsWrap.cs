/*
 * Defines managed classes that carry breakline check limits, crossing results and segment check
 * results as plain public fields, plus a helper that copies a native string into a managed one.
 * The remaining declarations are value types for native ATL, standard-library, runtime and Windows
 * structures. Each reserves the byte count set by its StructLayout Size and exposes no usable
 * members, so managed code can only hold them, copy them as raw blocks or reach them through
 * pointers. Attributes from Microsoft.VisualC mark these as native C++ types.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

using Microsoft.VisualC;

using ATL;

using std;

namespace BreakingToolsWrap
{
	/// <summary>
	/// Groups four numeric limits: a maximum length, a maximum Z change and an elevation range from
	/// minElev to maxElev. Nothing here checks that minElev is at most maxElev, so code that reads
	/// these values must not assume that order.
	/// </summary>
	public class CheckParameter
	{
		public double maxLength;
		public double maxDeltaZ;
		public double minElev;
		public double maxElev;
	}

	/// <summary>
	/// Describes one crossing between two named breaklines. The position and the elevation
	/// difference are stored as text, so any numeric comparison or sorting has to parse them first,
	/// and their format is whatever the producer wrote.
	/// </summary>
	public class CrossingData
	{
		public string breakline1Name;
		public string breakline2Name;
		public string northing;
		public string easting;
		public string elevationDifference;
	}

	/// <summary>
	/// Records one checked breakline segment: its start and end points, each as northing, easting
	/// and elevation text, plus a free-text problem description. All fields are strings, so an
	/// empty or null value stays as it is and is never validated here.
	/// </summary>
	public class SegmentCheckData
	{
		public string breaklineName;
		public string startNorthing;
		public string startEasting;
		public string startElevation;
		public string endNorthing;
		public string endEasting;
		public string endElevation;
		public string problem;
	}

	public partial class BreakingTools
	{
		/// <summary>
		/// Reads the first 8 bytes of the handle as a char pointer and copies UTF-16 characters
		/// from that address up to the first NUL. The result is a new managed string that does not
		/// depend on the native buffer afterwards. The handle pointer must be valid and its first
		/// word must point to a NUL-terminated buffer, otherwise the copy reads arbitrary memory or
		/// faults.
		/// </summary>
		public static unsafe string toManagedString(NativeStringHandle* s)
		{
			// For example, if the handle's first word points to the characters 'A', 'B', NUL, the
			// cast yields that pointer and the result is "AB".
			return new string(*(char**)s);
		}
	}
}

// ============= native class =====================
namespace ATL
{
	/// <summary>
	/// Public because the public toManagedString takes a pointer to it, and C# rejects a public
	/// method whose signature uses a less accessible type. Its 8 bytes hold exactly the one
	/// pointer-sized word that toManagedString reads.
	/// </summary>
	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	[StructLayout(LayoutKind.Sequential, Size = 8)]
	public struct NativeStringHandle
	{
		/// <summary>
		/// Private and never read in managed code; the word is reached only by casting a pointer to
		/// this struct, as toManagedString does.
		/// </summary>
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 8)]
	[NativeCppClass]
	[MiscellaneousBits(65)]
	[DebugInfoInPDB]
	internal struct IAtlStringMgr
	{
		private long value;
	}

	/// <summary>
	/// The Size of 96 pads the struct well past its single 8-byte field, so a by-value copy or a
	/// sizeof still covers all 96 bytes that the native layout needs.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 96)]
	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	internal struct CAtlBaseModule
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 72)]
	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	internal struct CAtlComModule
	{
		private long value;
	}

	[DebugInfoInPDB]
	[MiscellaneousBits(64)]
	[NativeCppClass]
	[StructLayout(LayoutKind.Sequential, Size = 4)]
	internal struct CAtlException
	{
		private int value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 48)]
	[MiscellaneousBits(64), NativeCppClass, DebugInfoInPDB]
	internal struct CAtlStringMgr
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 8)]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	[DebugInfoInPDB]
	internal struct NativeAtlBlock
	{
		private long value;
	}

	/// <summary>
	/// Size 24 with one long field leaves 16 unnamed trailing bytes that only native code
	/// interprets.
	/// </summary>
	[MiscellaneousBits(65), NativeCppClass, DebugInfoInPDB]
	[StructLayout(LayoutKind.Sequential, Size = 24)]
	internal struct CStringData
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 72)]
	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(65)]
	internal struct _ATL_OBJMAP_ENTRY30
	{
		private long value;
	}

	/// <summary>
	/// Here the Size of 2 matches the one short field exactly, so no padding is added.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 2)]
	[MiscellaneousBits(65)]
	[DebugInfoInPDB]
	[NativeCppClass]
	internal struct ATLSTRINGRESOURCEIMAGE
	{
		private short value;
	}
}

namespace std
{
	[StructLayout(LayoutKind.Sequential, Size = 8)]
	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	internal struct _Aux_cont
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 8)]
	[MiscellaneousBits(64)]
	[NativeCppClass]
	[DebugInfoInPDB]
	internal struct _Container_base_aux
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 16)]
	[DebugInfoInPDB]
	[MiscellaneousBits(65), NativeCppClass]
	internal struct _Fac_node
	{
		private long value;
	}

	[MiscellaneousBits(64)]
	[NativeCppClass]
	[DebugInfoInPDB]
	[StructLayout(LayoutKind.Sequential, Size = 8)]
	internal struct _Iterator_base_aux
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 16)]
	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	internal struct NativeChainBlock
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 16)]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	[DebugInfoInPDB]
	internal struct NativeLinkBlock
	{
		private long value;
	}

	[DebugInfoInPDB]
	[MiscellaneousBits(64)]
	[StructLayout(LayoutKind.Sequential, Size = 24)]
	[NativeCppClass]
	internal struct NativeTripleBlock
	{
		private long value;
	}

	[DebugInfoInPDB]
	[MiscellaneousBits(64)]
	[NativeCppClass]
	[StructLayout(LayoutKind.Sequential, Size = 24)]
	internal struct NativeSpanBlock
	{
		private long value;
	}

	[MiscellaneousBits(64)]
	[DebugInfoInPDB]
	[NativeCppClass]
	[StructLayout(LayoutKind.Sequential, Size = 16)]
	internal struct NativeQuadBlock
	{
		private long value;
	}

	[NativeCppClass]
	[StructLayout(LayoutKind.Sequential, Size = 16)]
	[DebugInfoInPDB]
	[MiscellaneousBits(64)]
	internal struct NativePairBlock
	{
		private long value;
	}

	/// <summary>
	/// UnsafeValueType marks the struct as holding a fixed buffer, so the runtime guards stack
	/// instances of it against overruns. The same applies to every struct below that carries this
	/// attribute.
	/// </summary>
	[DebugInfoInPDB]
	[NativeCppClass]
	[StructLayout(LayoutKind.Sequential, Size = 40)]
	[MiscellaneousBits(64), UnsafeValueType]
	internal struct NativeCallFrame
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 24)]
	[DebugInfoInPDB]
	[MiscellaneousBits(64)]
	[NativeCppClass]
	internal struct bad_alloc
	{
		private long value;
	}

	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	[StructLayout(LayoutKind.Sequential, Size = 24)]
	internal struct exception
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 64)]
	[DebugInfoInPDB]
	[MiscellaneousBits(64)]
	[UnsafeValueType]
	[NativeCppClass]
	internal struct length_error
	{
		private long value;
	}

	[MiscellaneousBits(64)]
	[UnsafeValueType]
	[DebugInfoInPDB]
	[NativeCppClass]
	[StructLayout(LayoutKind.Sequential, Size = 64)]
	internal struct logic_error
	{
		private long value;
	}

	/// <summary>
	/// Public, like NativeSegmentBlock below, while the other std structs are internal. Both
	/// reserve 48 bytes.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 48)]
	[MiscellaneousBits(64)]
	[DebugInfoInPDB]
	[NativeCppClass]
	public struct NativeRangeBlock
	{
		private long value;
	}

	[StructLayout(LayoutKind.Sequential, Size = 48)]
	[MiscellaneousBits(64)]
	[NativeCppClass, DebugInfoInPDB]
	public struct NativeSegmentBlock
	{
		private long value;
	}
}

namespace CrtImplementationDetails
{
	[MiscellaneousBits(64)]
	[DebugInfoInPDB]
	[StructLayout(LayoutKind.Sequential, Size = 8)]
	[NativeCppClass]
	internal struct LanguageSupport
	{
		private long value;
	}
}

namespace std
{
	[DebugInfoInPDB]
	[NativeCppClass]
	[MiscellaneousBits(64)]
	internal struct NativeMoveHelper
	{
		public static unsafe void Transfer(NativeMoveHelper* s, NativeMoveHelper* t)
		{
		}
	}

	[NativeCppClass]
	[MiscellaneousBits(64)]
	[DebugInfoInPDB]
	internal struct NativeSwapHelper
	{
		public static unsafe void Exchange(NativeSwapHelper* s, NativeSwapHelper* t)
		{
		}
	}
}

/// <summary>
/// Its 32 bytes equal four 8-byte doubles, the same count and type as the fields of CheckParameter,
/// although only the first double is named here.
/// </summary>
[DebugInfoInPDB]
[MiscellaneousBits(65)]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 32)]
public struct BelretecUiReportCheckParameter
{
	private double value;
}

[MiscellaneousBits(65), DebugInfoInPDB, NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 16)]
internal struct _EXCEPTION_POINTERS
{
	private long value;
}

/// <summary>
/// Four bytes, the size of one int field.
/// </summary>
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 4)]
[DebugInfoInPDB, MiscellaneousBits(65)]
internal struct HINSTANCE__
{
	private int value;
}

[DebugInfoInPDB]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 4)]
[MiscellaneousBits(65)]
internal struct HRSRC__
{
	private int value;
}

[MiscellaneousBits(65)]
[NativeCppClass]
[DebugInfoInPDB]
[StructLayout(LayoutKind.Sequential, Size = 40)]
internal struct _RTL_CRITICAL_SECTION
{
	private long value;
}

/// <summary>
/// These RTTI and throw-descriptor layouts use int fields, and their sizes of 20, 28 and 36 bytes
/// are all multiples of 4.
/// </summary>
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 36)]
[DebugInfoInPDB]
[MiscellaneousBits(65)]
internal struct _s__CatchableType
{
	private int value;
}

[DebugInfoInPDB]
[NativeCppClass]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size = 36)]
internal struct _s__RTTIBaseClassDescriptor2
{
	private int value;
}

[NativeCppClass]
[DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 20), MiscellaneousBits(65)]
internal struct _s__RTTIClassHierarchyDescriptor
{
	private int value;
}

[StructLayout(LayoutKind.Sequential, Size = 36)]
[DebugInfoInPDB, MiscellaneousBits(65), NativeCppClass]
internal struct _s__RTTICompleteObjectLocator2
{
	private int value;
}

[StructLayout(LayoutKind.Sequential, Size = 28)]
[NativeCppClass]
[MiscellaneousBits(65), DebugInfoInPDB]
internal struct _s__ThrowInfo
{
	private int value;
}

[UnsafeValueType]
[NativeCppClass]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size = 36), DebugInfoInPDB]
internal struct NativeDescriptor
{
	private long value;
}

/// <summary>
/// The sizes of 38 and 39 bytes for this struct and the next are not multiples of their 8-byte
/// field, so code must take sizes from sizeof and not infer them from the field.
/// </summary>
[NativeCppClass]
[UnsafeValueType]
[DebugInfoInPDB]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size = 38)]
internal struct NativeHandleBlock
{
	private long value;
}

[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 39)]
[UnsafeValueType]
[MiscellaneousBits(65)]
[DebugInfoInPDB]
internal struct NativeCookie
{
	private long value;
}

[UnsafeValueType]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size = 40), NativeCppClass, DebugInfoInPDB]
internal struct NativeSlot
{
	private long value;
}

[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 20)]
[DebugInfoInPDB]
[MiscellaneousBits(65)]
internal struct NativeCounterBlock
{
	private int value;
}

[StructLayout(LayoutKind.Sequential, Size = 28)]
[DebugInfoInPDB, MiscellaneousBits(65)]
[NativeCppClass]
internal struct NativeStateBlock
{
	private int value;
}

[DebugInfoInPDB]
[NativeCppClass]
[StructLayout(LayoutKind.Sequential, Size = 12)]
[MiscellaneousBits(65)]
internal struct NativeTagBlock
{
	private int value;
}

[MiscellaneousBits(65)]
[DebugInfoInPDB]
[StructLayout(LayoutKind.Sequential, Size = 20)]
[NativeCppClass]
internal struct NativeRefBlock
{
	private int value;
}

[DebugInfoInPDB]
[MiscellaneousBits(65)]
[StructLayout(LayoutKind.Sequential, Size = 28)]
[NativeCppClass]
internal struct NativeIndexBlock
{
	private int value;
}

[MiscellaneousBits(65)]
[NativeCppClass]
[DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 12)]
internal struct NativeFlagBlock
{
	private int value;
}

[StructLayout(LayoutKind.Sequential, Size = 8)]
[DebugInfoInPDB]
[MiscellaneousBits(65)]
[NativeCppClass]
internal struct NativeWordBlock
{
	private long value;
}

/// <summary>
/// Carries no StructLayout of its own and serves only as the enclosing type for the two row layouts
/// nested inside it.
/// </summary>
[MiscellaneousBits(64), DebugInfoInPDB]
[NativeCppClass]
internal struct BelretecUiBreakingToolsReport
{
	/// <summary>
	/// CLSCompliant(false) excludes these public nested structs from CLS checks. This row reserves
	/// 64 bytes, while CrossingRowData reserves 40.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Size = 64)]
	[NativeCppClass]
	[DebugInfoInPDB]
	[MiscellaneousBits(65), CLSCompliant(false)]
	public struct CheckRowData
	{
		private long value;
	}

	[CLSCompliant(false), NativeCppClass, DebugInfoInPDB]
	[StructLayout(LayoutKind.Sequential, Size = 40)]
	[MiscellaneousBits(65)]
	public struct CrossingRowData
	{
		private long value;
	}
}
