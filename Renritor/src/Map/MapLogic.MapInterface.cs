using Renritor.Data;

namespace Renritor.Map
{
    /// <summary>A map interface is the context of the map logic of each connection added to it.</summary>
    public abstract partial class MapInterface : IMapLogicContext
    {
    }

    /// <summary>
    /// The map logic of a connection of the application's map interface hands what it highlights, marks
    /// and zooms to, and its messages, to that map interface, under the connection's handle there.
    /// </summary>
    public partial class MapLogic
    {
        private int handle;

        /// <summary>The map interface the map logic hands its jobs to; null when it was made without one.</summary>
        public MapInterface MapInterface
        {
            get { return Context as MapInterface; }
        }

        /// <summary>The connection's handle in the map interface (added when the map logic is made).</summary>
        private int Handle
        {
            get { return handle; }
        }

        /// <summary>
        /// Adds the connection to the map interface. A connection whose jobs were not read works in job 1
        /// (the job the map interface takes for none).
        /// </summary>
        private void AddConnectionToMapInterface()
        {
            handle = MapInterface.GetConnectionHandle(Connection);
            if (handle != 0)
                return;
            if (Connection.Jobs == null)
                Connection.Jobs = new JobCollection { Selected = new Job { ID = 1 } };
            handle = MapInterface.AddConnection(Connection);
        }
    }
}
