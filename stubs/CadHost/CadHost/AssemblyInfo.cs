// Stand-in for the CAD program: its add-ons (the civil and architecture stand-ins) reach the
// drawing database's own bookkeeping, as the program's add-ons do.
using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("CivilHost")]
[assembly: InternalsVisibleTo("AecHost")]
