/*
 * Reuses the inherited short-to-bool conversion and macro sending unchanged, under another name.
 */
using Autodesk.AutoCAD.Windows.Data;
using Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.Map.Ribbon
{
    public class SystemVariableToggleButtonConverter : CommandDrivenValueToBooleanConverter
    {
    }
}
