/*
 * Converts a numeric bound value into a check state. In the other direction, it turns the user's
 * check or uncheck into a command macro sent to the active document instead of writing a value
 * back.
 */
using System;
using System.Windows.Data;
using System.Globalization;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Windows.Data;

namespace Autodesk.Map.Ribbon
{
    public class CommandDrivenValueToBooleanConverter : IValueConverter
    {                
        public string OnMacro
        {
            get;
            set;
        }

        public string OffMacro
        {
            get;
            set;
        }
        
        /// <summary>
        /// Determine whether the value means checked
        /// </summary>
        protected virtual bool IsChecked(object value)
        {            
            // Unboxes the value as short, so the bound value must be a boxed Int16. 0 gives false;
            // any other value, such as 1 or -1, gives true.
            return (short)value != 0;
        }

        public object Convert(object value, Type targetType,
                        object parameter, CultureInfo culture)
        {
            return IsChecked(value);
        }

        public object ConvertBack(object value, Type targetType,
                        object parameter, CultureInfo culture)
        {
            bool blnOn = (bool)value;
            // Sends OnMacro for true and OffMacro for false, each prefixed with two characters of
            // code 3. A null or empty macro for the requested state sends nothing.
            if (blnOn && !string.IsNullOrEmpty(OnMacro))
            {
                Application.DocumentManager.MdiActiveDocument.SendStringToExecute(string.Format("{0}{1}{2}", System.Convert.ToChar(3), System.Convert.ToChar(3), OnMacro), true, false, false);
            }
            else if (!blnOn && !string.IsNullOrEmpty(OffMacro))
            {
                Application.DocumentManager.MdiActiveDocument.SendStringToExecute(string.Format("{0}{1}{2}", System.Convert.ToChar(3), System.Convert.ToChar(3), OffMacro), true, false, false);
            }
            // DataBindings.DoNothing is returned in place of a value for the binding source.
            return DataBindings.DoNothing;
        }
    }
}
