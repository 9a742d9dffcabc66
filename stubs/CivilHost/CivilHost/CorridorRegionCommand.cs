// Stand-in for the civil add-on's command that builds a corridor region from an assembly: the
// user names the baseline's alignment and profile, the station interval, and the assembly's
// subassemblies by class, each with its parameters and targets.
using System.Globalization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices;

namespace CivilHost
{
    public sealed partial class CivilCommands
    {
        /// <summary>A corridor of one region: its name, the alignment and profile (handles), the
        /// station interval, then one line Class[;Name=value...] per subassembly until an empty
        /// line (a target's value is the handle of a surface, profile or alignment). Shows the
        /// points, links and shapes of each station.</summary>
        [CommandMethod("CIVILHOST", "CORRIDORREGION", CommandFlags.Modal)]
        public void CorridorRegionCommand()
        {
            string name = Ask("Corridor name: ");
            if (name == null)
                return;
            ObjectId alignmentId = AskObject<Alignment>("Alignment: ");
            ObjectId profileId = AskObject<Profile>("Profile: ");
            string interval = Ask("Station interval <10>: ");
            Baseline baseline = new Baseline(alignmentId, profileId, string.IsNullOrEmpty(interval) ? 10 : double.Parse(interval, CultureInfo.InvariantCulture));
            string line;
            while (!string.IsNullOrEmpty(line = Ask("Subassembly class[;Name=value...]: ")))
            {
                int semicolon = line.IndexOf(';');
                baseline.Assembly.Add(new AppliedSubassembly
                {
                    ClassName = (semicolon < 0 ? line : line.Substring(0, semicolon)).Trim(),
                    Settings = semicolon < 0 ? "" : line.Substring(semicolon + 1),
                });
            }
            baseline.Sections.AddRange(CorridorEngine.Build(baseline, baseline.Assembly));
            Corridor corridor = new Corridor { Name = name };
            corridor.BaselineList.Add(baseline);
            corridor.SetDatabaseDefaults(Document.Database);
            Show("Corridor", Objects.AddToModelSpace(Document.Database, corridor));
        }
    }
}
