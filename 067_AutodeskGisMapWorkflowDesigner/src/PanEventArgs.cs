/*
 * Event data carrying one flag, InPan, which is set at construction and read-only afterwards.
 */
using System;

namespace Autodesk.Gis.Map.Workflow.Designer
{
    public class PanEventArgs : EventArgs
    {
        private bool bInPan = false;

        public bool InPan
        {
            get { return this.bInPan; }
        }

        public PanEventArgs(bool bInPan) : base()
        {
            this.bInPan = bInPan;
        }
    }
}
