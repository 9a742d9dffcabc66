// Stand-in for MC3DotNetWrapper, the CAD program's usage telemetry (waypoints with states and
// attributes). No telemetry service runs here: the facade answers that it is not initialized, and a
// reached waypoint is counted in memory only.
using System.Collections.Generic;

namespace MC3DotNetWrapper
{
    public class mgMLAttribute
    {
        public mgMLAttribute(string name, object value) { Name = name; Value = value; }
        public string Name { get; private set; }
        public object Value { get; private set; }
    }

    public class mgMLState
    {
        private readonly List<mgMLAttribute> attributes = new List<mgMLAttribute>();
        public mgMLState(string name) { Name = name; }
        public string Name { get; private set; }
        public void AddAttribute(mgMLAttribute attribute) { attributes.Add(attribute); }
        public IList<mgMLAttribute> Attributes { get { return attributes; } }
    }

    public class mgMLWaypoint
    {
        private readonly List<mgMLState> states = new List<mgMLState>();
        public mgMLWaypoint(string name) { Name = name; }
        public string Name { get; private set; }
        public void SetName(string name) { Name = name; }
        public void AddState(mgMLState state) { states.Add(state); }
        public IList<mgMLState> States { get { return states; } }
    }

    public static class mgMLFacade
    {
        public static bool IsMC3Initialized() { return false; }
        public static bool IsMC3Active() { return false; }
        public static int ReachedCount { get; private set; }
        public static void WaypointReached(mgMLWaypoint waypoint)
        {
            if (waypoint != null && IsMC3Initialized() && IsMC3Active()) ReachedCount++;
        }
    }
}
