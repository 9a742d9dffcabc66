using System;
using System.Collections.Generic;

namespace Autodesk.Spatial.Studio.UI.StyleEditor
{
    /// <summary>
    /// Keeps the text shown for each enum value, so a list shows localized names and the chosen
    /// text maps back to its value.
    /// </summary>
    public static class EnumLocalizer
    {
        private static readonly Dictionary<Enum, string> displayValues = new Dictionary<Enum, string>();

        public static void SetDisplayValue(Enum value, string displayValue)
        {
            displayValues[value] = displayValue;
        }

        /// <summary>
        /// The text set for the value, else its name.
        /// </summary>
        public static string GetDisplayValue(Enum value)
        {
            string text;
            return displayValues.TryGetValue(value, out text) && !string.IsNullOrEmpty(text) ? text : value.ToString();
        }

        /// <summary>
        /// The value of the enum type whose text is displayValue; a text set for none is taken as a name.
        /// </summary>
        public static object GetEnumValue(Type enumType, string displayValue)
        {
            foreach (Enum value in Enum.GetValues(enumType))
            {
                if (GetDisplayValue(value) == displayValue)
                    return value;
            }
            return Enum.Parse(enumType, displayValue);
        }
    }
}
