using System.Collections.Generic;
using Renritor.Data.UnitSupport;

namespace Renritor.Data
{
    public partial class TBConnection
    {
        private readonly Dictionary<MeasuringUnitType, MeasuringUnit> units = new Dictionary<MeasuringUnitType, MeasuringUnit>();

        /// <summary>The unit the connection keeps values of a type in; Undefined when none is set.</summary>
        public MeasuringUnit GetUnit(MeasuringUnitType type)
        {
            MeasuringUnit unit;
            return units.TryGetValue(type, out unit) ? unit : MeasuringUnit.Undefined;
        }

        public void SetUnit(MeasuringUnitType type, MeasuringUnit unit)
        {
            units[type] = unit;
        }
    }
}
