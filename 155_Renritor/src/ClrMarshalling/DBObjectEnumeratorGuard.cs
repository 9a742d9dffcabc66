/*
 * Wraps one block table record enumerator and disposes it through IDisposable when the guard is
 * disposed, giving the enumerator a using-scoped lifetime. op_MemberSelection returns the held
 * enumerator for use while the guard is alive. Dispose(true) calls ReleaseHandle, which skips a
 * null enumerator.
 */
namespace ClrMarshalling {
    internal class DBObjectEnumeratorGuard : System.IDisposable {
        private Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator enumerator;
        public DBObjectEnumeratorGuard(Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator _ptr) {
            enumerator = _ptr;
        }
        [global::System.Runtime.CompilerServices.SpecialName]
        public Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator op_MemberSelection() {
            Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator held = enumerator;
            return held;
        }
        private void ReleaseHandle() {
            if (this.IsValid()) {
                global::System.IDisposable disposable = enumerator;
                if (disposable != null) {
                    disposable.Dispose();
                }
            }
        }
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
        private bool IsValid() {
            // A guard constructed with null makes IsValid false, so Dispose does nothing.
            bool valid = enumerator != null;
            return valid;
        }
        protected virtual void Dispose([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool disposing) {
            // With disposing false nothing is released, so only the public Dispose path reaches
            // the enumerator.
            if (disposing) {
                this.ReleaseHandle();
            }
        }
        public void Dispose() {
            Dispose(true);
            global::System.GC.SuppressFinalize(this);
        }
    }
}
