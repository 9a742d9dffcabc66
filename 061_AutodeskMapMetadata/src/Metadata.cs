using System.Xml;

namespace Autodesk.Map.Metadata {
    /// <summary>
    /// This class represents metadata associate with several standards such as FGDC
    /// </summary>
    public class Metadata {
        private string _standard;
        private XmlElement _content;
        /// <summary>
        /// Create Metadata Object.
        /// </summary>
        /// <param name="standard">Metadata standard</param>
        /// <param name="content">Metadata content</param>
        public Metadata(string standard, XmlElement content) {
            _standard = standard;
            _content = content;
        }

        /// <summary>
        /// Metadata standard (such as FGDC).
        /// </summary>
        public string Standard {
            get {
                return _standard;
            }
        }

        /// <summary>
        /// Metadata content.
        /// </summary>
        public XmlElement Content {
            get {
                return _content;
            }
            set
            {
                _content = value;
            }
        }
        /// <summary>
        /// Parse metadata string to get Metadata object.
        /// </summary>
        /// <param name="metadata"></param>
        /// <returns></returns>
        public static Metadata Parse(string metadata) {
            // Parse expects the form "standard:xml", as written by ToString. The standard is the
            // text before the first colon, and the XML is everything after it. For example,
            // "FGDC:<metadata/>" gives the standard "FGDC" and the content "<metadata/>". With no
            // colon, IndexOf returns -1 and Substring throws ArgumentOutOfRangeException.
            // Malformed XML makes LoadXml throw XmlException.
            int pos = metadata.IndexOf(':');
            string standard = metadata.Substring(0, pos);
            string metadataContent = metadata.Substring(pos + 1);
            //create the xml document.
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(metadataContent);
            return new Metadata(standard, doc.DocumentElement);
        }

        public override string ToString() {
            // This writes the same form that Parse reads, so a standard containing a colon would
            // not round-trip.
            return this._standard + ":" + _content.OuterXml;
        }
    }
}
