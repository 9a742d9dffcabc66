// The combo-box tree's DropDown event (raised each time its drop-down tree opens), which 008's data
// grid handles to fill the tree again.
using System;

namespace Autodesk.Gis.Map.UI
{
    public partial class ComboBoxTree
    {
        private EventHandler m_dropDownOpening;

        public event EventHandler DropDown
        {
            add
            {
                if (m_dropDownOpening == null)
                    m_dropDown.Opening += DropDown_Opening;
                m_dropDownOpening += value;
            }
            remove { m_dropDownOpening -= value; }
        }

        private void DropDown_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (m_dropDownOpening != null)
                m_dropDownOpening(this, EventArgs.Empty);
        }
    }
}
