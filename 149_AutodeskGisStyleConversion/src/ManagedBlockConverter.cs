/*
 * Wraps native block-converter and database pointers in a disposable class; Dispose runs Init on
 * both the explicit and the finalizer branch.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.StyleConversion {
	public partial class ManagedBlockConverter : IDisposable {
		private unsafe BlockConverter* m_pBlkConv;
		private unsafe AcDbDatabase* m_pDb;

		private void InitConverter() {
			this.Init();
		}

		public ObjectModels.SymbolDefinition.SymbolDefinitionBase Convert(string blockName) {
			double height = 0.0;
			double width = 0.0;
			// The size outputs start at zero, and this overload discards whatever the
			// three-argument Convert writes to them.
			return this.Convert(blockName, ref width, ref height);
		}

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			if (disposing) {
				this.Init();
			} else {
				this.Init();
			}
		}

		public void Dispose() {
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
