namespace Autodesk.Aec.UI.Ribbon
{
  /// <summary>
  /// Xaml class used to align a system variable on the ribbon with the system variable value
  /// This class does not work without the link that it contains.
  /// The link needs to have:
  ///  1 command
  ///  2 parameters - the first for On and the second for Off
  ///  3 knowntocommandname - the variable name
  /// </summary>
  public class SystemVariableToggleButtonConverter : CommandDrivenValueToBooleanConverter
  { 
  }
}
