/*
 * Keeps a file name, a scale and a native host-services pointer taken from an IntPtr; every
 * cleanup path, including both Dispose branches, only sets that pointer to null.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.StyleConversion {
	public class ManagedLineConverter : IDisposable {
		private unsafe AcDbHostApplicationServices* m_pDbApServ;
		private string m_linFileName;
		private double m_scale;

		public unsafe ManagedLineConverter(string linFileName, IntPtr pAcDbHostApplicationServices, double scale) {
			this.m_pDbApServ = (AcDbHostApplicationServices*)0;
			this.m_linFileName = linFileName;
			this.m_scale = scale;
			// The IntPtr is reinterpreted, not copied; nothing in this class frees it, and a zero
			// IntPtr leaves the field null.
			this.m_pDbApServ = (AcDbHostApplicationServices*)pAcDbHostApplicationServices.ToPointer();
		}

		private unsafe void InitConverter() {
			this.m_pDbApServ = (AcDbHostApplicationServices*)0;
		}

		private unsafe void cleanup() {
			this.m_pDbApServ = (AcDbHostApplicationServices*)0;
		}

		protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			if (disposing) {
				this.m_pDbApServ = (AcDbHostApplicationServices*)0;
			} else {
				this.m_pDbApServ = (AcDbHostApplicationServices*)0;
			}
		}

		public void Dispose() {
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
