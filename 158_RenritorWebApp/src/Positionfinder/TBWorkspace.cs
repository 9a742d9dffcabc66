/*
 * Serializable, read-only name and ID pair for a workspace. The Workspaces property of
 * WebPageLogic creates one for each connection workspace, with the workspace's Guid ID turned into
 * a string.
 */
using System;

namespace Renritor.Web.App.Positionfinder
{
    [Serializable()]
    public class TBWorkspace
    {
        #region Public Methods
        public TBWorkspace(string name, string id)
        {
            _name = name;
            _id = id;
        }


        #endregion

        #region Properties
        public string Name
        {
            get { return _name; }
        }
        public string Id
        {
            get { return _id; }
        }
        #endregion

        #region Private Members
        private string _name;
        private string _id;
        #endregion
    }
}
