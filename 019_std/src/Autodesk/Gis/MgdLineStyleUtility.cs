/*
 * Provides a disposable object with no state. The constructor and Dispose(bool) are both empty, so
 * disposal does nothing unless overridden.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Autodesk.Gis
{
	public class MgdLineStyleUtility : IDisposable
	{
		public MgdLineStyleUtility()
		{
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
