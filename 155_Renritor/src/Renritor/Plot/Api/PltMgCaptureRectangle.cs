/*
 * Wraps a native capture-rectangle entity implemented in tbPlotReader.dll. Each setter and
 * MarkForErasure follow the same path: GetNativePointer turns the wrapper's UnmanagedObject into a
 * NativeCaptureEntity pointer, that pointer goes to a P/Invoke export, and the returned
 * ErrorStatus is passed to Interop.Check. The properties are write-only, so values set here cannot
 * be read back through them.
 */
using System;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using g3DBasePtr = System.IntPtr;
using gGeomBasePtr = System.IntPtr;
using PltMgCaptureRectanglePtr = System.IntPtr;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// PltMgCaptureRectangle entity for use with tbPlotReader.
    /// </summary>
    [Wrapper("CaptureRectangle")]
    public partial class PltMgCaptureRectangle : Entity
    {
        #region C++ Signatures
        [DllImport("tbPlotReader.dll")]
        static extern ErrorStatus acmdApiSetAllowedModifications(IntPtr unmanagedPointer, ModificationOptions modifications);
        /// <summary>
        /// UnmanagedType.U1 marshals the bool as a single byte, matching a C++ bool rather than the
        /// four-byte Win32 BOOL that is otherwise used.
        /// </summary>
        [DllImport("tbPlotReader.dll")]
        static extern ErrorStatus acmdApiMarkForErasure(IntPtr unmanagedPointer, 
            [MarshalAsAttribute(UnmanagedType.U1)] bool allowErase);
        [DllImport("tbPlotReader.dll")]
        static extern ErrorStatus acmdApiSetLockInteractive(IntPtr unmanagedPointer,
            [MarshalAsAttribute(UnmanagedType.U1)] bool interactiveLocked); 
        #endregion

        /// <summary>
        /// Wraps a native object that already exists rather than creating one; isNotifying is
        /// passed unchanged to the Entity base.
        /// </summary>
        internal PltMgCaptureRectangle(IntPtr unmanagedPointer, [MarshalAsAttribute(UnmanagedType.U1)] bool isNotifying)
            : base(unmanagedPointer, isNotifying)
        {
        }

        #region AllowedModifications
        
        /// <summary>
        /// Set operations that may be applied to this rectangle by the user.
        /// </summary>
        public unsafe ModificationOptions AllowedModifications
        {
            set
            {
                Renritor.Plot.Entity.NativeCaptureEntity* plotEnt = GetNativePointer();
                Interop.Check((int)acmdApiSetAllowedModifications(new IntPtr(plotEnt), value));
            }
        }
        #endregion AllowedModifications

        #region InteractiveEditLocked
        /// <summary>
        /// Whether interactive editing via grips (drag edit) is locked
        /// </summary>
        public unsafe bool InteractiveEditLocked
        {
            [param: MarshalAsAttribute(UnmanagedType.U1)]
            set
            {
                Renritor.Plot.Entity.NativeCaptureEntity* plotEnt = GetNativePointer();
                Interop.Check((int)acmdApiSetLockInteractive(new IntPtr(plotEnt), value));
            }
        }
        #endregion InteractiveEditLocked
        
        #region AddAllowErase

        /// <summary>
        /// Mark for erasure.
        /// </summary>
        /// <param name="allowErase">If false, the property is not actually marked for erasure, despite the
        /// command.</param>
        public unsafe void MarkForErasure([MarshalAsAttribute(UnmanagedType.U1)] bool allowErase)
        {
            // Builds the pointer inline instead of through a local, but the call and the error
            // check follow the same path as the setters.
            Interop.Check((int)acmdApiMarkForErasure(new IntPtr(GetNativePointer()), allowErase));
        }

        #endregion AddAllowErase

        /// <summary>
        /// The pointer is valid only while the native object behind UnmanagedObject is alive, so it
        /// must not be kept after the wrapper is disposed.
        /// </summary>
        internal unsafe Renritor.Plot.Entity.NativeCaptureEntity* GetNativePointer()
        {
            IntPtr unmanagedPtr = UnmanagedObject;
            return (Renritor.Plot.Entity.NativeCaptureEntity*)unmanagedPtr.ToPointer();
        }
    }
}
