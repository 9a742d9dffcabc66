using System.Collections.Generic;
using System.Data;
using Renritor.Data.Provider;
using Renritor.Data.Sys;
using Renritor.Map;

namespace Renritor.Data
{
    /// <summary>
    /// The data connection of an open workspace, over the system connection's database: the
    /// data models the database holds (TB_DATAMODEL), jobs, and the map logic attached to it.
    /// </summary>
    public partial class TBConnection
    {
        private Dictionary<DMCodeNumber, string> dataModelCodes;

        public TBConnection(SysConnection sysConnection)
        {
            TBSysConnection = sysConnection;
        }

        public SysConnection TBSysConnection { get; private set; }

        public ConnectionIdentifier Identifier
        {
            get { return TBSysConnection.Identifier; }
        }

        /// <summary>The codes of the database's data models, with their names.</summary>
        public Dictionary<DMCodeNumber, string> DataModelCodes
        {
            get
            {
                if (dataModelCodes == null)
                {
                    dataModelCodes = new Dictionary<DMCodeNumber, string>();
                    using (IDbCommand command = TBSysConnection.CreateCommand("SELECT CODE, NAME FROM TB_DATAMODEL"))
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                            dataModelCodes[new DMCodeNumber(reader.GetString(0))] = reader.IsDBNull(1) ? string.Empty : reader.GetString(1);
                    }
                }
                return dataModelCodes;
            }
        }

        /// <summary>Whether edits go through jobs; the jobs and the selected one.</summary>
        public bool IsJobEnabled { get; set; }

        public JobCollection Jobs { get; set; }

        internal MapLogic MapLogic { get; set; }

        /// <summary>The map logic created for this connection; null until one is.</summary>
        public MapLogic GetMapLogic()
        {
            return MapLogic;
        }
    }

    /// <summary>The jobs of a connection and the one selected.</summary>
    public partial class JobCollection : List<Job>
    {
        public Job Selected { get; set; }
    }

    /// <summary>A job edits are made in.</summary>
    public class Job
    {
        public long ID { get; set; }
    }
}
