/*
 * Hosts two labelled text boxes and passes activity on them to subscribers. Focusing a box raises
 * DescriptorEvent with the key "absres" or "ordres", and any text edit raises SaveChange with the
 * edited box as sender, so one handler can tell the two fields apart.
 */
using System;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    public partial class FGDCHorizontalPair : UserControl
    {
        public FGDCHorizontalPair()
        {
            InitializeComponent();
        }

        private void textBoxabsres_Enter(object sender, EventArgs e)
        {
            // The key tells a subscriber which of the two fields gained focus.
            DescriptorEventArgs de = new DescriptorEventArgs("absres");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, de);
            }
        }

        private void textBoxordres_Enter(object sender, EventArgs e)
        {
            DescriptorEventArgs de = new DescriptorEventArgs("ordres");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, de);
            }
        }

        public event EventHandler SaveChange;

        private void textBoxabsres_TextChanged(object sender, EventArgs e)
        {
            if (SaveChange != null)
            {
                // The text box itself is passed as sender so a shared SaveChange handler can see
                // which field changed.
                SaveChange(textBoxabsres, e);
            }
        }

        private void textBoxordres_TextChanged(object sender, EventArgs e)
        {
            if (SaveChange != null)
            {
                SaveChange(textBoxordres, e);
            }
        }

        /// <summary>
        /// As a plain delegate field rather than an event, it stays null until something is
        /// assigned, and the Enter handlers skip raising it while it is null.
        /// </summary>
        public EventHandler<DescriptorEventArgs> DescriptorEvent;
    

    }
}
