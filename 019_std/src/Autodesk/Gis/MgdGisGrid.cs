/*
 * Holds a raw pointer to a native grid and returns it as either void* or GisGrid*. Nothing is read
 * from the grid here. Dispose has no effect unless a subclass overrides Dispose(bool).
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Autodesk.Gis
{
	public class MgdGisGrid : IDisposable
	{
		protected unsafe void* m_pvUnmngdObject;

		public unsafe MgdGisGrid(GisGrid* pGrid)
		{
			this.m_pvUnmngdObject = pGrid;
		}

		public unsafe MgdGisGrid(IntPtr pGrid)
		{
			this.m_pvUnmngdObject = ((IntPtr)pGrid).ToPointer();
		}

		public unsafe void* GetInternalObject()
		{
			return this.m_pvUnmngdObject;
		}

		internal unsafe GisGrid* GetInternalGrid()
		{
			GisGrid* pGisGrid1 = null;

			
			// A null stored pointer returns null; any other pointer is returned cast to GisGrid*.
			if (this.m_pvUnmngdObject != null)
			{
				pGisGrid1 = (GisGrid*)this.m_pvUnmngdObject;
			}

			return pGisGrid1;
		}

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool fDiposing)
		{
		}

		public void Dispose()
		{
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
