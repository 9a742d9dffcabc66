// Stand-in for the civil add-on's subassembly parameters (Autodesk.Civil.Runtime Param* and their
// collections): named values a subassembly declares with their defaults, which the corridor
// engine then sets from the assembly's input, and the targets (surfaces, alignments, profiles)
// and marked points it hands in.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.Roadway.DatabaseServices;

namespace Autodesk.Civil.Runtime
{
    public enum ParamAccessType { Input = 0, Output = 1 }

    /// <summary>What a logical name (a target declared in GetLogicalNames) stands for.</summary>
    public enum ParamLogicalNameType { Surface = 1, OffsetTarget = 4, ElevationTarget = 5 }

    public interface IParam
    {
        string DisplayName { get; set; }
        ParamAccessType Access { get; set; }
    }

    public abstract class Param : IParam
    {
        public string Name { get; internal set; }
        public string DisplayName { get; set; }
        public ParamAccessType Access { get; set; }
    }

    public abstract class Param<T> : Param
    {
        public T Value { get; set; }
    }

    public sealed class ParamDouble : Param<double> { }
    public sealed class ParamLong : Param<int> { }
    public sealed class ParamString : Param<string> { }
    public sealed class ParamSurface : Param<ObjectId> { }
    public sealed class ParamAlignment : Param<ObjectId> { }
    public sealed class ParamElevationTarget : Param<SlopeElevationTarget> { }
    public sealed class ParamOffsetTarget : Param<WidthOffsetTarget> { }

    /// <summary>A marked point. Station and Offset hold its plan position (easting, northing), as
    /// the subassemblies read them: they hand them to Alignment.StationOffset.</summary>
    public sealed class ParamPoint : Param
    {
        public double Station { get; set; }
        public double Offset { get; set; }
        public double Elevation { get; set; }
    }

    /// <summary>Parameters by name; adding a name again sets its value and keeps the parameter.</summary>
    public abstract class ParamCollection<TParam, TValue> : IEnumerable where TParam : Param<TValue>, new()
    {
        private readonly List<TParam> items = new List<TParam>();

        internal List<TParam> Items { get { return items; } }

        internal TParam Find(string name) { return items.FirstOrDefault(p => p.Name == name); }

        public TParam Add(string name, TValue value)
        {
            TParam param = Find(name);
            if (param == null)
                items.Add(param = new TParam { Name = name, DisplayName = name });
            param.Value = value;
            return param;
        }

        /// <summary>Throws ArgumentException for a name that was never added.</summary>
        public TValue Value(string name)
        {
            TParam param = Find(name);
            if (param == null)
                throw new ArgumentException("No parameter " + name);
            return param.Value;
        }

        internal void CopyFrom(ParamCollection<TParam, TValue> other)
        {
            foreach (TParam p in other.items)
                Add(p.Name, p.Value).Access = p.Access;
        }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public sealed class ParamDoubleCollection : ParamCollection<ParamDouble, double> { }
    public sealed class ParamLongCollection : ParamCollection<ParamLong, int> { }
    public sealed class ParamStringCollection : ParamCollection<ParamString, string> { }
    public sealed class ParamSurfaceCollection : ParamCollection<ParamSurface, ObjectId> { }
    public sealed class ParamAlignmentCollection : ParamCollection<ParamAlignment, ObjectId> { }
    public sealed class ParamElevationTargetCollection : ParamCollection<ParamElevationTarget, SlopeElevationTarget> { }
    public sealed class ParamOffsetTargetCollection : ParamCollection<ParamOffsetTarget, WidthOffsetTarget> { }

    /// <summary>The points marked along one station of a corridor, by name.</summary>
    public sealed class ParamPointCollection : IEnumerable
    {
        private readonly List<ParamPoint> items = new List<ParamPoint>();

        internal void Mark(string name, double easting, double northing, double elevation)
        {
            items.RemoveAll(p => p.Name == name);
            items.Add(new ParamPoint { Name = name, DisplayName = name, Station = easting, Offset = northing, Elevation = elevation });
        }

        /// <summary>Throws ArgumentException for a name no point was marked with.</summary>
        public ParamPoint Value(string name)
        {
            ParamPoint point = items.FirstOrDefault(p => p.Name == name);
            if (point == null)
                throw new ArgumentException("No marked point " + name);
            return point;
        }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
}
