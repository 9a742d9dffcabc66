using System;
using OSGeo.FDO.Geometry;
using Renritor.GeometryConverter.API;
using Renritor.Graphic;
using Dimensionality = Renritor.GeometryConverter.API.Dimensionality;

namespace Renritor.GeometryConverter.Fdo
{
    public partial class Converter
    {
        /// <summary>
        /// The geometry as a native geometry record (IntPtr, the default), as FGF bytes or as the
        /// feature data library's geometry; null when it cannot be given as destinationType.
        /// </summary>
        public virtual unsafe object ConvertTo(Geometry geometry, Type destinationType, Dimensionality dimensionality)
        {
            object result = ConvertTo(geometry, dimensionality);
            if (result == null || destinationType == null || destinationType == typeof(IntPtr))
            {
                return result;
            }
            rp* record = (rp*)((IntPtr)result).ToPointer();
            byte[] fgf = new byte[record->Length];
            System.Runtime.InteropServices.Marshal.Copy(new IntPtr(record->Fgf), fgf, 0, fgf.Length);
            System.Runtime.InteropServices.Marshal.FreeHGlobal(new IntPtr(record->Fgf));
            System.Runtime.InteropServices.Marshal.FreeHGlobal((IntPtr)result);
            if (destinationType == typeof(byte[]))
            {
                return fgf;
            }
            if (typeof(IGeometry).IsAssignableFrom(destinationType))
            {
                IGeometry fdoGeometry = new FgfGeometryFactory().CreateGeometryFromFgf(fgf);
                return destinationType.IsInstanceOfType(fdoGeometry) ? fdoGeometry : null;
            }
            return null;
        }
    }
}
