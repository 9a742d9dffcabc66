/*
 * WPF value converter for the status log that turns an activity's result text into a status icon.
 * A result equal to the localized "Succeeded" text gets the success icon, and any other result
 * gets the error icon. The image sources come from the resources of the assembly that holds
 * ImageResourceHelper.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using System.Globalization;
using System.Reflection;
using System.Diagnostics;

using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Services
{
    [ValueConversion(typeof(string), typeof(System.Windows.Controls.Image))]
    class LogFormImageConverter : IValueConverter
    {
        #region IValueConverter Members

        /// <summary>
        /// Convert the activity result into its status image
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string result = value as string;
            ImageSource imgSrc = null;
            // The comparison is against the localized text, so a result written in another
            // language does not match and gets the error icon.
            if (result == LocalizedStrings.GetString("Succeeded"))
            {
                imgSrc = ImageResourceHelper.GetWPFImage(typeof(ImageResourceHelper).Assembly, 
                                                                        "Autodesk.Gis.Map.Workflow.Services.Resources.successful_activity.ico").Source;
            }
            else
            {
                imgSrc = ImageResourceHelper.GetWPFImage(typeof(ImageResourceHelper).Assembly, 
                                                                             "Autodesk.Gis.Map.Workflow.Services.Resources.activity_error.ico").Source;
            }

            return imgSrc;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Conversion is one-way: converting back signals a break to any attached debugger and
            // returns null.
            Debugger.Break();
            return null;
        }
        #endregion
    }
}
