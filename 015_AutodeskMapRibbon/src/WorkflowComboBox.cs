using System.Windows.Controls;

namespace Autodesk.Map.Ribbon
{
    /// <summary>
    /// The ribbon's drop-down that shows a WorkflowCombo: its sizes until the combo is given others.
    /// </summary>
    public class WorkflowComboBox : ComboBox
    {
        public const double DefaultSelectedItemWidth = 150;
        public const double DefaultDropDownWidth = 300;
        public const double DefaultDropDownHeight = 200;
    }
}
