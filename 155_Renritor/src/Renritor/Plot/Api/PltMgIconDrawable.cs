using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using System.Drawing;
using System.Runtime.InteropServices;
using g3DBasePtr = System.IntPtr;

namespace Renritor.Plot.Api
{
    [Wrapper("IconDrawable")]
    public partial class PltMgIconDrawable : Drawable
    {
        #region C++ Signatures
        /// <summary>
        /// Rotation is clockwise from up, as given to the native call.
        /// </summary>
        [DllImport("tbPlotReader.dll")]
        static extern ErrorStatus acmdApiSetRotation(IntPtr unmanagedPointer, double rotationCw);
        [DllImport("tbPlotReader.dll")]
        static extern ErrorStatus acmdApiSetAttachment(IntPtr unmanagedPointer, IconAttachment attachmentPoint);
        [DllImport("tbPlotReader.dll")]
        static extern ErrorStatus acmdApiSetRotateIcon(IntPtr unmanagedPointer,
            [MarshalAsAttribute(UnmanagedType.U1)] bool rotateIcon);
        [DllImport("tbPlotReader.dll")]
        static extern ErrorStatus acmdApiSetIconSpacing(IntPtr unmanagedPointer, double iconSpacing); 
        #endregion

        /// <summary>
        /// Wraps an existing native drawable; isNotifying is passed straight to the base wrapper.
        /// </summary>
        internal PltMgIconDrawable(IntPtr unmanagedPointer, [MarshalAsAttribute(UnmanagedType.U1)] bool isNotifying)
            : base(unmanagedPointer, isNotifying)
        {
        }
        /// <summary>
        /// Set the icon to be drawn in world space.
        /// </summary>
        /// <param name="insertPoint">1) The insertion point into world space for the icon. The
        /// insertion point of the icon image is set relative to the given attachment point.
        /// 2) The insertion point of the arbitrary boxes is set relative to a default attachment
        /// point of MiddleCenter.
        /// </param>
        /// <param name="rotationCw">Clockwise rotation value from up in degrees.</param>
        /// <param name="attachmentPoint">Which part of the icon should be anchored to insertPoint</param>
        /// <param name="iconData">Raster or vector icon data to use.</param>
        public void Set(Point2d insertPoint, double rotationCw, IconAttachment attachmentPoint,
            System.Drawing.Bitmap iconData)
        {
            // The shorter overload fixes the fourth and fifth arguments to false and 0.5.
            Set(insertPoint, rotationCw, attachmentPoint, iconData, false, 0.5);
        }
        

        #region Rotation
        /// <summary>
        /// Rotation from the up direction (North)
        /// </summary>
        public unsafe double Rotation
        {
            set
            {
                Renritor.Plot.Entity.NativeIconEntity* plotEnt = GetIconPointer();
                Interop.Check((int)acmdApiSetRotation(new IntPtr(plotEnt), value));
            }
        }
        #endregion Rotation

        #region Attachment
        /// <summary>
        /// Attach a part of the rotated icon image to its insertion point
        /// </summary>
        public unsafe IconAttachment Attachment
        {
            // Write-only; the attachment decides which point of the rotated icon sits on the
            // insertion point.
            set
            {
                Renritor.Plot.Entity.NativeIconEntity* plotEnt = GetIconPointer();
                Interop.Check((int)acmdApiSetAttachment(new IntPtr(plotEnt), value));
            }
        }
        #endregion Attachment

        #region RotateIcon
        /// <summary>
        /// Write-only flag passed to the native icon; marshalled as a one-byte bool.
        /// </summary>
        public unsafe bool RotateIcon
        {
            [param: MarshalAsAttribute(UnmanagedType.U1)]
            set
            {
                Renritor.Plot.Entity.NativeIconEntity* plotEnt = GetIconPointer();
                Interop.Check((int)acmdApiSetRotateIcon(new IntPtr(plotEnt), value));
            }
        }
        #endregion RotateIcon


        #region Spacing
        /// <summary>
        /// Spacing in world space units between icons
        /// </summary>
        public unsafe double IconSpacing
        {
            set
            {
                // NaN and infinities are rejected here before they reach native code; negative
                // values and zero still pass.
                if(Double.IsNaN(value) || Double.IsInfinity(value))
                {
                    throw new ArgumentException("Parameter is not a valid double number", "IconSpacing");
                }
                Renritor.Plot.Entity.NativeIconEntity* plotEnt = GetIconPointer();
                Interop.Check((int)acmdApiSetIconSpacing(new IntPtr(plotEnt), value));
            }
        }
        #endregion
        
        /// <summary>
        /// Always reports a null id, because this drawable is not a database-resident object.
        /// </summary>
        public override Autodesk.AutoCAD.DatabaseServices.ObjectId Id { get { return ObjectId.Null; } }

        /// <summary>
        /// Reinterprets the wrapper's native pointer as the icon entity type; only valid while the
        /// native object is alive.
        /// </summary>
        internal unsafe Renritor.Plot.Entity.NativeIconEntity* GetIconPointer()
        {
            IntPtr unmanagedPtr = UnmanagedObject;
            return (Renritor.Plot.Entity.NativeIconEntity*)unmanagedPtr.ToPointer();
        }
    }
}
