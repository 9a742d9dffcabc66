using System;

namespace ObreRel.Data.Vesper
{
    /// <summary>
    /// Contains event information.
    /// </summary>
    public sealed class VesperWriteEventArgs : EventArgs
    {
        #region Properties

        ///<summary>
        /// The element type being written.
        ///</summary>
        public string ElementType { get; set; }

        /// <summary>
        /// A free-form description of the current write event.
        /// </summary>
        public string EventInfo { get; set; }

        ///<summary>
        /// Information Details regarding what the element current status is.
        ///</summary>
        public string Details { get; set; }

        /// <summary>
        /// Offset in the file where the element begins.
        /// </summary>
        public long FilePosition { get; set; }

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="VesperWriteEventArgs"/> class.
        /// </summary>
        public VesperWriteEventArgs()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="VesperWriteEventArgs"/> class.
        /// </summary>
        /// <param name="elementType">Class Name for the element type being written.</param>
        /// <param name="eventInfo">String representation for the current event.</param>
        /// <param name="details">String with information regarding what the element current status is.</param>
        /// <param name="filePosition">Offset in the file where the element begins.</param>
        public VesperWriteEventArgs(string elementType, string eventInfo, string details, long filePosition)
        {
            ElementType = elementType;
            EventInfo = eventInfo;
            Details = details;
            // The file position defaults to zero when the parameterless constructor is used.
            FilePosition = filePosition;
        }

        #endregion
    }
}
