namespace Renritor.Map.Gws
{
    using System;

    /// <summary>
    /// Provides data for the event fired when an external file is dropped as
    /// a raster/vector layer onto a MapGuide window.
    /// </summary>
    public class GwsDisplayModelEventArgs : EventArgs
    {
        /// <summary>
        /// The fields are set once through Initialize, so all three properties are read-only after
        /// construction.
        /// </summary>
        private string m_name;
        private string m_id;
        private string m_resourceName;

        /// <summary>
        /// Provides data for the event fired when an external file is dropped as
        /// a raster/vector layer onto a MapGuide window.
        /// </summary>
        ///
        /// <param name="name">The name of the file where the event was generated.</param>
        /// <param name="id">The id of the event: ADD_LAYER.</param>
        internal GwsDisplayModelEventArgs(string name, string id, string resourceName)
        {
            Initialize(name, id, resourceName);
        }

        internal GwsDisplayModelEventArgs(string name, string id)
        {
            // Events that do not carry a resource name get an empty string instead of null.
            Initialize(name, id, string.Empty);
        }

        /// <summary>
        /// The name of the file where the event was generated.
        /// </summary>
        public string FileName
        {
            get { return m_name; }
        }

        /// <summary>
        /// The id of the event, e.g. ADD_LAYER.
        /// </summary>
        public string ResourceId
        {
            get { return m_id; }
        }

        /// <summary>
        /// The name of the resource; only set for the changed resources event.
        /// </summary>
        public string ResourceName
        {
            get { return m_resourceName; }
        }

        private void Initialize(string name, string id, string resourceName)
        {
            m_name = name;
            m_id = id;
            m_resourceName = resourceName;
        }
    }
}
