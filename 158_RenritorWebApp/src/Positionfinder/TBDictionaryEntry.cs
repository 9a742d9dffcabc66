/*
 * Serializable name and ID pair, both stored as strings. The constructor sets them once and only
 * read-only properties expose them, so an entry cannot change after it is created.
 */
using System;


namespace Renritor.Web.App.Positionfinder
{
    [Serializable()]
    public class TBDictionaryEntry
    {

        #region Public Methods
        public TBDictionaryEntry(string name, string id)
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
