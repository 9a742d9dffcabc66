/*
 * A WPF tab item that handles keys for its owning TabControl. Up and Down move the selected tab by
 * one and stop at the first and last tab. Return moves focus to the WinForms ListBox given through
 * SetListBox and selects its first entry.
 */
using System.Windows.Input;
using WECtrls = System.Windows.Forms;
using WinCtrls = System.Windows.Controls;

namespace Autodesk.Gis.Map.Workflow.Services
{
    class ActivityTabItem : WinCtrls.TabItem
    {
        private WECtrls.ListBox m_listBox;
        private WinCtrls.TabControl m_tabControl;
        public ActivityTabItem(WinCtrls.TabControl tabControl)
        {
            m_tabControl = tabControl;
        }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.Key == Key.Up)
            {
                if (m_tabControl.SelectedIndex != 0)
                {
                    m_tabControl.SelectedIndex -= 1;
                }
                e.Handled = true;
            }
            if (e.Key == Key.Down)
            {
                if (m_tabControl.SelectedIndex != m_tabControl.Items.Count - 1)
                {
                    m_tabControl.SelectedIndex += 1;
                }
                e.Handled = true;
            }
            if (e.Key == Key.Return)
            {
                m_listBox.Focus();
                // Selects index 0, so the list box must have been set and must contain at least
                // one entry.
                m_listBox.SetSelected(0, true);
                e.Handled = true;
            }

        }

        public void SetListBox(WECtrls.ListBox listbox)
        {
            m_listBox = listbox;
        }

        public WECtrls.ListBox GetListBox()
        {
            return m_listBox;
        }

    }
}
