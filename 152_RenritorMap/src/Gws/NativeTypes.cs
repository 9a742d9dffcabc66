using System;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.DatabaseServices;

// The native types and halves of the map service the decompiled files name; their native module is not
// here, so each is given with the members the files use, doing the work in managed code.

namespace MapInterface
{
    /// <summary>The native feature entity of the map interface: the data types of its attribute values.</summary>
    public struct NativeEntity
    {
        public enum NativeDataType
        {
            eCharDataType,
            eSingleDataType,
            eDoubleDataType
        }
    }
}

namespace MdfModel
{
    /// <summary>The length units of a map definition's text sizes.</summary>
    public enum MdfUnit
    {
        Millimeters,
        Centimeters,
        Meters,
        Kilometers,
        Inches,
        Feet,
        Yards,
        Miles,
        Points
    }
}

namespace TbpReader
{
    public static class MapUtils
    {
        /// <summary>A height given in a map definition unit, in meters (the drawing's units of the map).</summary>
        public static double GetHeightInAutoCADUnits(MdfModel.MdfUnit unit, double height)
        {
            switch (unit)
            {
                case MdfModel.MdfUnit.Millimeters: return height * 0.001;
                case MdfModel.MdfUnit.Centimeters: return height * 0.01;
                case MdfModel.MdfUnit.Kilometers: return height * 1000.0;
                case MdfModel.MdfUnit.Inches: return height * 0.0254;
                case MdfModel.MdfUnit.Feet: return height * 0.3048;
                case MdfModel.MdfUnit.Yards: return height * 0.9144;
                case MdfModel.MdfUnit.Miles: return height * 1609.344;
                case MdfModel.MdfUnit.Points: return height * 0.0254 / 72.0;
                default: return height;
            }
        }
    }
}

namespace Renritor.Map.Gws
{
    /// <summary>The drawing as the native side sees it: the pointer Database.UnmanagedObject hands out.</summary>
    public struct NativeDatabase
    {
    }

    /// <summary>The window enumeration callback of user32's EnumChildWindows.</summary>
    internal delegate bool EnumWindowProc(IntPtr hwnd, IntPtr lParam);

    /// <summary>The feature data spatial operations (FdoSpatialOperations) a spatial mask maps to.</summary>
    public enum FdoSpatialOperation
    {
        Contains = 0,
        Crosses = 1,
        Disjoint = 2,
        Equals = 3,
        Intersects = 4,
        Overlaps = 5,
        Touches = 6,
        Within = 7,
        CoveredBy = 8,
        Inside = 9,
        EnvelopeIntersects = 10
    }

    internal partial class MapTextHelper
    {
        /// <summary>Meters per drawing unit of the drawing behind the native pointer (its INSUNITS).</summary>
        public static unsafe double GetCurrentMetersPerUnit(NativeDatabase* database)
        {
            Database managed = (Database)GCHandle.FromIntPtr(new IntPtr(database)).Target;
            if (managed.Insunits == Autodesk.AutoCAD.DatabaseServices.UnitsValue.Undefined)
                return 1.0;
            return Autodesk.AutoCAD.Runtime.UnitsConverter.GetConversionFactor(managed.Insunits, Autodesk.AutoCAD.DatabaseServices.UnitsValue.Meters);
        }
    }
}
