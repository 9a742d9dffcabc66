/*
 * Serializable name and ID pair for a workspace group. Both strings are fixed by the constructor
 * and can be read through get-only properties; nothing else holds or changes its state.
 */
using System;

namespace Renritor.Web.App.Positionfinder
{
    [Serializable()]
    public class TBWorkspaceGroup
    {
        #region Public Methods
        public TBWorkspaceGroup(string name, string id)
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
