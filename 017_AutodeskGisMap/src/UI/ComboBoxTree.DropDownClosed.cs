// The combo-box tree's DropDownClosed event (raised each time its drop-down tree closes), which the
// bulk copy program's source picker (075) handles.
using System;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.UI
{
    public partial class ComboBoxTree
    {
        private EventHandler m_dropDownClosed;

        public event EventHandler DropDownClosed
        {
            add
            {
                if (m_dropDownClosed == null)
                    m_dropDown.Closed += DropDown_Closed;
                m_dropDownClosed += value;
            }
            remove { m_dropDownClosed -= value; }
        }

        private void DropDown_Closed(object sender, ToolStripDropDownClosedEventArgs e)
        {
            if (m_dropDownClosed != null)
                m_dropDownClosed(this, EventArgs.Empty);
        }
    }
}
