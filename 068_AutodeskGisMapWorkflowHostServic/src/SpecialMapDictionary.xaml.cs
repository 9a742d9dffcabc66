/*
 * A WPF resource dictionary type whose empty constructor adds nothing beyond ResourceDictionary's
 * own behavior.
 */
using System.Windows.Controls;
using System.Windows;
using Autodesk.Gis.Map.Workflow.Designer.Common;


namespace Autodesk.Gis.Map.Workflow.HostService
{
    public class SpecialMapDictionary : ResourceDictionary
    {
        #region constructor
        public SpecialMapDictionary()
        {
        }
        #endregion
    }
}
