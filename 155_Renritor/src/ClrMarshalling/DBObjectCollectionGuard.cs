/*
 * Holds one disposable collection of database objects and disposes it when the guard is disposed,
 * so a using block can own the collection. op_MemberSelection hands out the held reference while
 * the guard keeps ownership. Dispose(true) runs ReleaseHandle, which disposes the collection only
 * when it is non-null.
 */
namespace ClrMarshalling {
    internal class DBObjectCollectionGuard : System.IDisposable {
        private Renritor.Collections.Generic.IDisposableCollection<Autodesk.AutoCAD.DatabaseServices.DBObject> collection;
        public DBObjectCollectionGuard(Renritor.Collections.Generic.IDisposableCollection<Autodesk.AutoCAD.DatabaseServices.DBObject> _ptr) {
            collection = _ptr;
        }
        [global::System.Runtime.CompilerServices.SpecialName]
        public Renritor.Collections.Generic.IDisposableCollection<Autodesk.AutoCAD.DatabaseServices.DBObject> op_MemberSelection() {
            // Returns the stored reference, which may be null. The guard still disposes that same
            // object later in Dispose.
            Renritor.Collections.Generic.IDisposableCollection<Autodesk.AutoCAD.DatabaseServices.DBObject> held = collection;
            return held;
        }
        private void ReleaseHandle() {
            if (this.IsValid()) {
                global::System.IDisposable disposable = collection;
                if (disposable != null) {
                    disposable.Dispose();
                }
            }
        }
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)]
        private bool IsValid() {
            // Casting to object makes this a plain reference check, bypassing any == overload on
            // the collection type.
            bool valid = (object)collection != null;
            return valid;
        }
        protected virtual void Dispose([global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool disposing) {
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
