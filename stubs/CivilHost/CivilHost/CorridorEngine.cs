// Stand-in for the civil add-on's corridor engine: it applies an assembly (subassemblies named by
// class, each with its parameters and targets) at every station of a baseline region, each
// subassembly drawing from the last point of the one before it, and keeps and shows the points,
// links and shapes of each station. Also the stock subassembly that marks a point, and the
// runtime that designed (generated-proxy) subassemblies forward to.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices;
using Autodesk.Civil.Roadway.DatabaseServices;
using Autodesk.Civil.Runtime;

namespace CivilHost
{
    /// <summary>The points, links and shapes of one station of a corridor region.</summary>
    [Serializable]
    internal sealed class CorridorSection
    {
        public double Station;
        public readonly List<string> Points = new List<string>(), Links = new List<string>(), Shapes = new List<string>();
        [NonSerialized] private readonly List<IPoint> pointRefs = new List<IPoint>();
        [NonSerialized] private readonly List<Link> linkRefs = new List<Link>();

        public CorridorSection(CorridorState state) : this(state.CurrentStation) { Add(state); }

        public CorridorSection(double station) { Station = station; }

        private static string F(double value) { return value.ToString("0.000", CultureInfo.InvariantCulture); }

        public void Add(CorridorState state)
        {
            foreach (Point point in state.Points)
            {
                pointRefs.Add(point);
                Points.Add(string.Format("Point {0} {1},{2} {3}", pointRefs.Count - 1, F(point.Offset), F(point.Elevation), point.Codes).TrimEnd());
            }
            foreach (Link link in state.Links)
            {
                linkRefs.Add(link);
                Links.Add(string.Format("Link {0} {1} {2}", linkRefs.Count - 1, string.Join("-", link.Points.Select(p => pointRefs.IndexOf(p))), link.Codes).TrimEnd());
            }
            foreach (Shape shape in state.Shapes)
                Shapes.Add(string.Format("Shape {0} {1}", string.Join(",", shape.Links.Select(l => linkRefs.IndexOf(l))), shape.Codes).TrimEnd());
        }
    }

    [Serializable]
    internal sealed class AppliedSubassembly
    {
        public string ClassName;
        public string Settings;
    }

    internal static class CorridorEngine
    {
        private static Editor Editor { get { return Application.DocumentManager.MdiActiveDocument.Editor; } }

        internal static CorridorState NewState(CorridorMode mode, ParamPointCollection markedPoints)
        {
            CorridorState state = new CorridorState(mode, markedPoints);
            state.Recorded += (level, text) => Editor.WriteMessage(text + "\n");
            return state;
        }

        internal static void Show(CorridorSection section)
        {
            Editor.WriteMessage("Station {0}\n", section.Station.ToString("0.000", CultureInfo.InvariantCulture));
            foreach (string line in section.Points.Concat(section.Links).Concat(section.Shapes))
                Editor.WriteMessage("  {0}\n", line);
        }

        /// <summary>A subassembly class of any loaded assembly, by full or plain name.</summary>
        private static Type Find(string className)
        {
            foreach (System.Reflection.Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type[] types;
                try { types = assembly.GetTypes(); }
                catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                Type type = types.FirstOrDefault(t => (t.FullName == className || t.Name == className) && Method(t, "Draw") != null);
                if (type != null)
                    return type;
            }
            throw new ArgumentException("No subassembly class " + className);
        }

        private static MethodInfo Method(Type type, string name)
        {
            return type.GetMethod(name, BindingFlags.Public | BindingFlags.Instance, null, Type.EmptyTypes, null);
        }

        /// <summary>Calls a subassembly's method with the state made active.</summary>
        private static void Call(object subassembly, string name, CorridorState state)
        {
            CorridorState.Active = state;
            try { Method(subassembly.GetType(), name).Invoke(subassembly, null); }
            catch (TargetInvocationException e) { ExceptionDispatchInfo.Capture(e.InnerException).Throw(); }
            finally { CorridorState.Active = null; }
        }

        private sealed class Configured
        {
            public string Name;
            public object Instance;
            public CorridorState Parameters;
        }

        /// <summary>Makes the subassembly, asks it for its targets and parameters, then sets them
        /// from Name=value pairs (a target by the handle of a surface, profile or alignment).</summary>
        private static Configured Configure(Database database, AppliedSubassembly applied)
        {
            Type type = Find(applied.ClassName);
            object instance = null;
            try { instance = Activator.CreateInstance(type, true); }
            catch (TargetInvocationException e) { ExceptionDispatchInfo.Capture(e.InnerException).Throw(); }
            CorridorState parameters = NewState(CorridorMode.Initialization, new ParamPointCollection());
            Call(instance, "GetLogicalNames", parameters);
            Dictionary<string, int> targets = parameters.ParamsLong.Items.ToDictionary(p => p.Name, p => p.Value);
            parameters.ParamsLong.Items.Clear();
            Call(instance, "GetInputParameters", parameters);
            Call(instance, "GetOutputParameters", parameters);
            foreach (string setting in (applied.Settings ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int equals = setting.IndexOf('=');
                string name = setting.Substring(0, equals).Trim(), value = setting.Substring(equals + 1).Trim();
                int target;
                if (targets.TryGetValue(name, out target))
                {
                    ObjectId id = database.GetObjectId(false, new Handle(long.Parse(value, NumberStyles.HexNumber)), 0);
                    if (target == (int)ParamLogicalNameType.Surface)
                        parameters.ParamsSurface.Add(name, id);
                    else if (target == (int)ParamLogicalNameType.ElevationTarget)
                        parameters.ParamsElevationTarget.Add(name, new SlopeElevationTarget(id));
                    else if (target == (int)ParamLogicalNameType.OffsetTarget)
                        parameters.ParamsOffsetTarget.Add(name, new WidthOffsetTarget(id));
                    else
                        parameters.ParamsAlignment.Add(name, id);
                }
                else if (parameters.ParamsDouble.Find(name) != null)
                    parameters.ParamsDouble.Add(name, double.Parse(value, CultureInfo.InvariantCulture));
                else if (parameters.ParamsLong.Find(name) != null)
                    parameters.ParamsLong.Add(name, int.Parse(value, CultureInfo.InvariantCulture));
                else if (parameters.ParamsString.Find(name) != null)
                    parameters.ParamsString.Add(name, value);
                else
                    throw new ArgumentException("No parameter " + name + " of " + applied.ClassName);
            }
            return new Configured { Name = type.Name, Instance = instance, Parameters = parameters };
        }

        /// <summary>Draws the assembly at each station of the baseline and shows each section. A
        /// subassembly that throws is recorded as an error and the next one goes on.</summary>
        internal static List<CorridorSection> Build(Baseline baseline, IList<AppliedSubassembly> assembly)
        {
            Database database = baseline.AlignmentId.Database;
            List<Configured> subassemblies = assembly.Select(a => Configure(database, a)).ToList();
            Profile profile = Objects.Get<Profile>(baseline.ProfileId);
            List<CorridorSection> sections = new List<CorridorSection>();
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                foreach (double station in baseline.Stations())
                {
                    ParamPointCollection marked = new ParamPointCollection();
                    CorridorSection section = new CorridorSection(station);
                    double offset = 0, elevation = profile.ElevationAt(station);
                    foreach (Configured subassembly in subassemblies)
                    {
                        CorridorState state = NewState(CorridorMode.Regular, marked);
                        state.CopyParams(subassembly.Parameters);
                        state.CurrentAlignmentId = baseline.AlignmentId;
                        state.CurrentStation = station;
                        state.CurrentOffset = offset;
                        state.CurrentElevation = elevation;
                        try { Call(subassembly.Instance, "Draw", state); }
                        catch (System.Exception e)
                        {
                            Editor.WriteMessage("{0} Error: {1}\n", subassembly.Name, e.Message);
                        }
                        section.Add(state);
                        if (state.Points.Count > 0)
                        {
                            offset = state.Points.Items.Last().Offset;
                            elevation = state.Points.Items.Last().Elevation;
                        }
                    }
                    Show(section);
                    sections.Add(section);
                }
                transaction.Commit();
            }
            return sections;
        }
    }

    /// <summary>Stand-in for the add-on's stock subassembly that marks its origin point under a
    /// name (kept upper-case) for the subassemblies after it at the same station.</summary>
    public sealed class MarkPoint : SATemplate
    {
        protected override void GetInputParametersImplement(CorridorState corridorState)
        {
            corridorState.ParamsString.Add("PointName", "");
        }

        protected override void DrawImplement(CorridorState corridorState)
        {
            if (corridorState.Mode == CorridorMode.Layout)
                return;
            double x = 0, y = 0;
            Objects.Get<Alignment>(corridorState.CurrentAlignmentId).PointLocation(corridorState.CurrentStation, corridorState.CurrentOffset, ref x, ref y);
            corridorState.ParamsPoint.Mark(corridorState.ParamsString.Value("PointName").ToUpperInvariant(), x, y, corridorState.CurrentElevation);
        }
    }

    /// <summary>Stand-in for the add-on's runtime of subassemblies designed in its composer, which
    /// the proxies generated from ProxyDllTemplate.tpl forward to. The designs (their definition
    /// files) are not here, so each call says so and nothing is drawn.</summary>
    public static class DesignedSubassembly
    {
        /// <summary>
        /// Every call that a generated proxy forwards ends here with only a message. In this stub a
        /// composer-designed subassembly therefore declares no targets or parameters and draws no
        /// points, links or shapes. The add-on's runtime instead loads the design's definition,
        /// declares its parameters and draws its geometry at each station.
        /// </summary>
        private static void Missing(string method, string className, string definition, string version)
        {
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("{0}.{1}: the design {2} (version {3}) is not here; nothing is drawn\n",
                className, method, definition, version);
        }

        public static void GetLogicalNames(string className, string definition, string version) { Missing("GetLogicalNames", className, definition, version); }
        public static void GetInputParameters(string className, string definition, string version) { Missing("GetInputParameters", className, definition, version); }
        public static void GetOutputParameters(string className, string definition, string version) { Missing("GetOutputParameters", className, definition, version); }
        public static void Draw(string className, string definition, string version) { Missing("Draw", className, definition, version); }
    }
}
