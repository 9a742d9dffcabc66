/*
 * Wraps a native data-exchange event object in a managed event-args type: constructors hand the
 * native pointer and autoDelete flag to the base class, and the pointer is later read back as the
 * native type.
 */
using System;
using Runtime = System.Runtime.InteropServices;
using OSGeo.FDO.Common;
using OSGeo.FDO.Geometry;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Filter;


namespace Autodesk.Gis.Map.Platform.DataExchange
{
    public partial class FeatureToBeEventArgs : FeatureEventArgs, IFeatureToBeEventArgs
    {
        internal FeatureToBeEventArgs(IntPtr unmanaged, [Runtime.MarshalAs(Runtime.UnmanagedType.U1)] bool autoDelete) : base(unmanaged, autoDelete)
        {

        }
        /// <summary>
        /// Passes a zero pointer with autoDelete false, so GetImpObj here yields a null pointer.
        /// </summary>
        public FeatureToBeEventArgs() : base(IntPtr.Zero, false)
        {
        }
        /// <summary>
        /// Reinterprets the stored pointer without any check.
        /// </summary>
        internal unsafe AcDxDataExchangeFeatureToBeEventArgs *GetImpObj()
        {
            return (AcDxDataExchangeFeatureToBeEventArgs *)this.UnmanagedObject.ToPointer();
        }
        /// <summary>
        /// Returns the same address as UnmanagedObject.
        /// </summary>
        public unsafe override IntPtr GetDisposableObject()
        {
            return new IntPtr(GetImpObj());
        }
    }
}
