using System;

namespace Renritor.Data.UnitSupport
{
    public static partial class Conversion
    {
        /// <summary>
        /// A value in one unit in another unit of the same type (through the units' factors); a
        /// value of an undefined unit, or into one, stays as it is.
        /// </summary>
        public static double FromUnitToUnit(double value, MeasuringUnit fromUnit, MeasuringUnit toUnit)
        {
            if (fromUnit == toUnit)
                return value;
            UnitDefinition from = UnitDefinitions.UnitDef(fromUnit);
            UnitDefinition to = UnitDefinitions.UnitDef(toUnit);
            if (null == from.UnitType || null == to.UnitType)
                return value;
            if (from.UnitType != to.UnitType)
                throw new ArgumentException(string.Format("The units {0} and {1} measure different quantities", fromUnit, toUnit));
            return value * from.Factor / to.Factor;
        }
    }
}
