using System;

namespace Renritor.Map.Gws
{
    /// <summary>
    /// Identifies GWS classes by means of a GUID.
    /// </summary>
    /// <remarks>This class must be used for all instances of GWS classes.</remarks>
    [AttributeUsage(AttributeTargets.Class)]
    public class GwsGuidClassAttribute : Attribute
    {
        /// <summary>
        /// Initializes an instance of GwsGuidClassAttribute with a given GWS class GUID.
        /// </summary>
        /// <param name="guid">The GUID assigned to a GWS class.</param>
        /// <remarks>
        /// Use Visual Studio to generate a GUID and convert this GUID into a string with the format
        /// "xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx".
        /// </remarks>
        public GwsGuidClassAttribute(string guid)
        {
            // The string is stored as given, without any format check.
            m_guid = guid;
        }

        /// <summary>
        /// The GUID assigned to a GWS class.
        /// </summary>
        public string ClassGuid
        {
            get { return m_guid; }
        }

        private string m_guid;
    }
}
