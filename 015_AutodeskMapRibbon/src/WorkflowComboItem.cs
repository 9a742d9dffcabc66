/*
 * A ribbon item with a FileName added; WorkflowCombo stores the full path there, matches items by
 * it and saves it.
 */
using System.Windows;
using Autodesk.Windows;

namespace Autodesk.Map.Ribbon
{
    public class WorkflowComboItem : RibbonItem
    {
        private string fileName;

        public string FileName
        {
            get
            {
                return fileName;
            }
            set
            {
                fileName = value;
            }
        }
    }
}
