/*
 * Wraps a raw pointer to a native raster band and exposes its data type, cell values, statistics,
 * extent, text and derived bands. Each member passes the stored pointer to a native band_
 * function, so every read reflects the native band's current state and no data is copied ahead of
 * time. Aspect and slope bands come back as new wrappers around pointers the native side returns.
 * Dispose releases nothing, so the native band must outlive every wrapper that holds its pointer.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis
{
	public class MgdGisBand : IDisposable
	{
		/// <summary>
		/// DataType casts the native integer straight to this enum, so a code outside 0x0 to 0xc
		/// becomes an unnamed enum value rather than an error.
		/// </summary>
		public enum MdfBandDataType
		{
			UnsignedInt8 = 0x0,
			UnsignedInt16 = 0x1,
			UnsignedInt32 = 0x2,
			UnsignedInt64 = 0x3,
			Int8 = 0x4,
			Int16 = 0x5,
			Int32 = 0x6,
			Int64 = 0x7,
			Boolean = 0x8,
			Bit2 = 0x9,
			Bit4 = 0xa,
			Double32 = 0xb,
			Double64 = 0xc,
		}

		/// <summary>
		/// The pointer is stored untyped, set only by the constructors, and cast back to GisBand*
		/// before each native call.
		/// </summary>
		protected unsafe void* m_pvUnmngdObject;

		public unsafe MgdGisBand(GisBand* pBand)
		{
			this.m_pvUnmngdObject = pBand;
		}

		/// <summary>
		/// A zero IntPtr is stored as a null pointer without any check.
		/// </summary>
		public unsafe MgdGisBand(IntPtr pBand)
		{
			this.m_pvUnmngdObject = ((IntPtr)pBand).ToPointer();
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public override unsafe bool Equals(object obj)
		{
			// Equality is by native pointer, so two separate wrappers over the same band compare
			// equal.
			MgdGisBand mgdBand1 = obj as Autodesk.Gis.MgdGisBand;
		
			if (null == mgdBand1)
			{
				return false;
			}
			else
			{
				return this.m_pvUnmngdObject == mgdBand1.m_pvUnmngdObject;
			}
		}

		public unsafe MgdGisBand.MdfBandDataType DataType
		{
			get
			{
				return (MgdGisBand.MdfBandDataType) Module1.band_getDataType((GisBand*)this.m_pvUnmngdObject);
			}
		}

		/// <summary>
		/// i and j are handed to the native call unchanged; no range check against XCount or YCount
		/// happens here.
		/// </summary>
		public unsafe double GetValueAsDouble(uint i, uint j)
		{
			return (double)Module1.band_getValueAsDouble((GisBand*)this.m_pvUnmngdObject, i, j);
		}

		public unsafe uint GetColorValue(uint i, uint j)
		{
			return Module1.band_getColorValue((GisBand*)this.m_pvUnmngdObject, i, j);
		}

		public unsafe double GetMean()
		{
			return (double)Module1.band_getMean((GisBand*)this.m_pvUnmngdObject);
		}

		public unsafe double GetDeviation()
		{
			return (double)Module1.band_getDeviation((GisBand*)this.m_pvUnmngdObject);
		}

		public unsafe uint XCount
		{
			get
			{
				return Module1.band_getXCount((GisBand*)this.m_pvUnmngdObject);
			}
		}

		public unsafe uint YCount
		{
			get
			{
				return Module1.band_getYCount((GisBand*)this.m_pvUnmngdObject);
			}
		}

		public unsafe string Name
		{
			get
			{
				// Copies the native null-terminated characters into a new managed string on each
				// read, so the result stays usable after the native buffer changes.
				return new string(Module1.band_getName((GisBand*)this.m_pvUnmngdObject));
			}
		}

		public unsafe string Description
		{
			get
			{
				return new string(Module1.band_getDescription((GisBand*)this.m_pvUnmngdObject));
			}
		}

		public unsafe double MinZ
		{
			get
			{
				return (double)Module1.band_getMinZ((GisBand*)this.m_pvUnmngdObject);
			}
		}

		public unsafe double MaxZ
		{
			get
			{
				return (double)Module1.band_getMaxZ((GisBand*)this.m_pvUnmngdObject);
			}
		}

		public unsafe Autodesk.Gis.MgdGisBand AspectBand
		{
			get
			{
				// A null native pointer yields null; otherwise each read builds a fresh wrapper,
				// which Equals matches to any other wrapper holding the same pointer.
				GisBand* pGisBand1 = Module1.band_getAspectBand((GisBand*)this.m_pvUnmngdObject);

				Autodesk.Gis.MgdGisBand mgdGisBand1;

				
				if (pGisBand1 != null)
				{
					mgdGisBand1 = new Autodesk.Gis.MgdGisBand(pGisBand1);
				}
				else
				{
					mgdGisBand1 = null;
				}

				return mgdGisBand1;
			}
		}

		public unsafe Autodesk.Gis.MgdGisBand SlopeBand
		{
			get
			{
				GisBand* pGisBand1 = Module1.band_getSlopeBand((GisBand*)this.m_pvUnmngdObject);

				Autodesk.Gis.MgdGisBand mgdGisBand1;
				
				if (pGisBand1 != null)
				{
					mgdGisBand1 = new Autodesk.Gis.MgdGisBand(pGisBand1);
				}
				else
				{
					mgdGisBand1 = null;
				}

				return mgdGisBand1;
			}
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public unsafe bool IsValid(uint i, uint j)
		{
			return Module1.band_isValid((GisBand*)this.m_pvUnmngdObject, i, j);
		}

		/// <summary>
		/// Gives code in this assembly the raw band pointer without going through the public
		/// members.
		/// </summary>
		internal unsafe GisBand* GetInternalBand()
		{
			return (GisBand*)this.m_pvUnmngdObject;
		}

		/// <summary>
		/// The body is empty, so disposing releases no native memory unless a subclass overrides
		/// this method.
		/// </summary>
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool fDiposing)
		{
		}

		public void Dispose()
		{
			this.Dispose(true);
			// Stops a derived class's finalizer, if one exists, from running again after an
			// explicit Dispose.
			GC.SuppressFinalize(this);
		}
	}
}
