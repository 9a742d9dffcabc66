using System;
using System.Linq;
using System.Workflow.Runtime.Tracking;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// Custom EventArgs class for holding custom logging info from a step
    /// </summary>
    public class TrackingEventArgs : EventArgs
    {
        /// <summary>
        /// Set by the constructor and replaceable afterwards.
        /// </summary>
        private string message;
        /// <summary>
        /// Message property
        /// </summary>
        public string Message
        {
            get { return this.message; }
            set { this.message = value; }
        }

        /// <summary>
        /// Starts null because the constructor sets only the message, so handlers must allow for a
        /// record that was never assigned.
        /// </summary>
        private TrackingRecord trackingRecord;
        /// <summary>
        /// TrackingRecord property
        /// </summary>
        public TrackingRecord TrackingRecord
        {
            get { return this.trackingRecord; }
            set { this.trackingRecord = value; }
        }

        /// <summary>
        /// Custom EventArgs class for holding custom logging info from a step
        /// </summary>
        /// <param name="msg">The message string</param>
        public TrackingEventArgs(string msg)
        {
            this.message = msg;
        }

     
    }
}
