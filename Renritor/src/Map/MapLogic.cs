using System;
using System.Collections.Generic;
using Renritor.Data;

namespace Renritor.Map
{
    /// <summary>What a map interface hands to the map logic it creates; null where there is none.</summary>
    public interface IMapLogicContext
    {
    }

    /// <summary>Flags of a map command.</summary>
    [Flags]
    public enum MapCommandFlags
    {
        None = 0,
        /// <summary>The command shows as a button in the map's toolbar.</summary>
        DisplyInToolbar = 1
    }

    /// <summary>
    /// The product's logic over the map of a connection: here, the map's message line. Each
    /// message is logged and kept, and <see cref="MessageWritten"/> tells the map window.
    /// </summary>
    public partial class MapLogic
    {
        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(MapLogic));
        private readonly List<string> messages = new List<string>();

        public MapLogic(IMapLogicContext context, TBConnection connection)
        {
            Context = context;
            Connection = connection;
            if (MapInterface != null)
                AddConnectionToMapInterface();
        }

        public IMapLogicContext Context { get; private set; }

        public TBConnection Connection { get; private set; }

        public IList<string> Messages
        {
            get { return messages.AsReadOnly(); }
        }

        public event EventHandler MessageWritten;

        public virtual void WriteMessage(string message)
        {
            logger.Info(message);
            messages.Add(message);
            if (MapInterface != null)
                MapInterface.WriteMessage(message);
            EventHandler handler = MessageWritten;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }

    /// <summary>Creates the map logic of a connection and attaches it there.</summary>
    public class MapLogicService
    {
        private static readonly MapLogicService instance = new MapLogicService();

        public static MapLogicService GetInstance()
        {
            return instance;
        }

        public MapLogic CreateMapLogic(IMapLogicContext context, TBConnection connection)
        {
            MapLogic mapLogic = new MapLogic(context, connection);
            connection.MapLogic = mapLogic;
            return mapLogic;
        }
    }
}
