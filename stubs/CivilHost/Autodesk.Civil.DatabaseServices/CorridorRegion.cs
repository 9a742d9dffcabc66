// Stand-in for the civil add-on's corridor regions: a baseline keeps the sections its assembly
// of subassemblies gave at each station.
using System.Collections.Generic;
using CivilHost;

namespace Autodesk.Civil.DatabaseServices
{
    public sealed partial class Baseline
    {
        internal readonly List<AppliedSubassembly> Assembly = new List<AppliedSubassembly>();
        internal readonly List<CorridorSection> Sections = new List<CorridorSection>();
    }
}
