using System;
using Autodesk.Windows;
using Autodesk.AutoCAD.Ribbon;

namespace Autodesk.Aec.UI.Ribbon
{
    /// <summary>
    /// Shows values the selected objects have in common on the contextual tabs' buttons.
    /// </summary>
    public static class CommonProperties
    {
        /// <summary>
        /// Shows a count on the count button of a split button of the active tab: its text is the
        /// string resource with the count in it. A count of -1 means the selected objects do not
        /// agree, which disables the button and leaves its text.
        /// </summary>
        public static void UpdateCount(string splitBtnId, string countBtnId, string strResId, int count)
        {
            RibbonTab ribbonTab = RibbonServices.RibbonPaletteSet.RibbonControl.ActiveTab;
            RibbonSplitButton splitButton = (ribbonTab == null) ? null : ribbonTab.FindItem(splitBtnId) as RibbonSplitButton;
            if (null == splitButton)
            {
                return;
            }
            foreach (RibbonItem item in splitButton.Items)
            {
                if (item.Id == countBtnId)
                {
                    item.IsEnabled = (count >= 0);
                    if (count >= 0)
                    {
                        item.Text = String.Format(StringResourceManager.CultureInfo, StringResourceManager.GetString(strResId), count);
                    }
                }
            }
        }
    }
}
