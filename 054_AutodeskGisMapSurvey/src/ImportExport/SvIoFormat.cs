using Autodesk.Gis.Map.Shared.AsciiImport;

namespace Autodesk.Gis.Map.Survey.ImportExport
{
    /// <summary>
    /// Describes one format to be used in the PlugIn manager
    /// </summary>
    public class SvIoFormat : ISvIoFormat
    {
        #region Constructors
        public SvIoFormat(string name, SvIoOperationType ioOperationType)
        {
            this.name = name;
            this.ioOperationType = ioOperationType;
        }
        #endregion

        #region ISvIoFormat Members

        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        public string Info
        {
            get { return info; }
            set { info = value; }
        }

        public string Key
        {
            get { return key; }
            set { key = value; }
        }

        public string[] Formats
        {
            get { return formats; }
            set { formats = value; }
        }

        public string Description
        {
            get { return description; }
            set { description = value; }
        }

        public string Title
        {
            get { return title; }
            set { title = value; }
        }

        public virtual bool SupportsPreview
        {
            get
            {
                return supportsPreview;
            }
            set
            {
                supportsPreview = value;
            }
        }

        /// <summary>
        /// The base format has no file information to show and returns null. Subclasses override
        /// this.
        /// </summary>
        virtual public object GetInfoFile(string fileName)
        {
            return null;
        }

        public SvIoOperationType IoOperationType
        {
            get
            {
                return ioOperationType;
            }
        }

        /// <summary>
        /// File browsers display Info, so it must be set before the format is listed.
        /// </summary>
        public override string ToString()
        {
            return Info;
        }

        public ICancelHandler CancelHandler
        {
            get
            {
                return cancelHandler;
            }
            set
            {
                cancelHandler = value;
            }
        }

        /// <summary>
        /// The base format declares no measures.
        /// </summary>
        public virtual SvMeasureType SupportedMeasures
        {
            get
            {
                return SvMeasureType.None;
            }
        }

        #endregion

        #region Private Fields

        private bool supportsPreview = false;
        private ICancelHandler cancelHandler = null;
        private SvIoOperationType ioOperationType;
        /// <summary>
        /// Name and key fields
        /// 
        /// Name is associated with this object.
        /// </summary>
        private string name = "";
        /// <summary>
        /// Info is the name as appears in the file browser
        /// </summary>
        private string info = "";
        /// <summary>
        /// (OPTIONAL) This field is used to describe the background implementation used to handle this format
        /// It is mainly usefull when this format is linked to a certain extension
        /// </summary>
        private string key = "";
        /// <summary>
        /// (OPTIONAL) This field is used for extensions that handle the same 
        /// </summary>
        private string[] formats = { "" };
        /// <summary>
        /// (OPTIONAL) Description field.
        /// Describes the usage/context of this format
        /// </summary>
        private string description = "";
        /// <summary>
        /// (OPTIONAL) 
        /// It is the title of the Open File Dialog. (Under windows only)
        /// i.e. the txt file dialog in windows uses this "Text files"
        /// </summary>
        private string title = "";
        #endregion
    }
}
