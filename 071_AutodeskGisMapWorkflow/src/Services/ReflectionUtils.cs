using System;
using System.Text;
using System.Reflection;
using System.Workflow.ComponentModel;
using System.Text.RegularExpressions;
using Autodesk.Gis.Map.Workflow.Resource;
using System.Globalization;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class ReflectionUtils
    {
        /// <summary>
        /// Returns the first matching attribute, inherited ones included, or default(T) when there
        /// is none.
        /// </summary>
        public static T GetAttribute<T>(PropertyInfo propInfo)
        {
            object[] attributes = propInfo.GetCustomAttributes(typeof(T), true);
            if (attributes != null && attributes.Length > 0)
            {
                return (T)attributes[0];
            }
            return default(T);
        }

        /// <summary>
        /// For an activity, a binding set on the matching dependency property is returned in place
        /// of the value. Otherwise the value is read only if propertyInfo equals one of the target
        /// type's public instance properties; any other property gives null.
        /// </summary>
        public static object GetPropertyValue(object targetObject, PropertyInfo propertyInfo)
        {
            Activity activity = targetObject as Activity;
            if (activity != null)
            {
                DependencyProperty dp = DependencyProperty.FromName(propertyInfo.Name, activity.GetType());
                if (dp != null)
                {
                    object v = activity.GetBinding(dp);
                    if (v != null)
                        return v;
                }
            }

            PropertyInfo[] propInfos = targetObject.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);
            foreach (PropertyInfo p in propInfos)
            {
                if (p == propertyInfo)
                {
                    return p.GetValue(targetObject, null);
                }
            }
            return null;
        }

        /// <summary>
        /// A binding is shown through the localized format with its Name and Path, wrapped in
        /// braces; any other value uses ToString.
        /// </summary>
        public static string GetPropertyValue(object propValue)
        {
            ActivityBind ab = propValue as ActivityBind;
            if (ab != null)
            {
                return "{" + string.Format(CultureInfo.CurrentCulture, LocalizedStrings.GetString("TextFormatOfActivityBind"), ab.Name, ab.Path) + "}";
            }
            else
            {
                return propValue.ToString();
            }
        }

        public static string GetPropertyValueDisplayName(object propValue)
        {
            if (propValue == null) return string.Empty;
            string text = propValue.ToString();
            string fs;
            string schema;
            string fc;
            if (GetFeatureClass(text, out fs, out schema, out fc))
            {
                return schema + ":" + fc;
            }
            else
            {
                return text;
            }
        }

        /// <summary>
        /// Without a binding, returns the value's text, or an empty string for null; with a
        /// binding, returns the brace form using the localized labels.
        /// </summary>
        public static string GetBindingValueDisplayName(DependencyObject obj, DependencyProperty depProp)
        {
            if (obj == null) return string.Empty;
            if (!obj.IsBindingSet(depProp))
            {
                object objValue = obj.GetValue(depProp);
                if (objValue != null)
                {
                    return obj.GetValue(depProp).ToString();
                }
                else
                {
                    return string.Empty;
                }
            }
            ActivityBind bind = obj.GetBinding(depProp);
            string value = "{" + LocalizedStrings.GetString("Activity") + "=" + bind.Name + ", " + LocalizedStrings.GetString("Path") + "=" + bind.Path + "}";
            return value;
        }

        public static ActivityBind ParseTextToBinding(string text)
        {
            //{Activity=Activity1, Path=abc}
            string pattern = @"\s*\{\s*" + LocalizedStrings.GetString("Activity").ToUpper(CultureInfo.CurrentCulture) + @"\s*=\s*([^,]+)\s*,\s*" + LocalizedStrings.GetString("Path").ToUpper(CultureInfo.CurrentCulture) + @"\s*=\s*([^\}]+)\s*}\s*";
            // IgnoreCase lets the upper-cased labels match text in any case. The captured names
            // keep any spaces before the comma or the closing brace.
            Regex regex = new Regex(pattern, RegexOptions.IgnoreCase);
            if (regex.IsMatch(text))
            {
                string activityName = regex.Match(text).Groups[1].Value;
                string propertyName = regex.Match(text).Groups[2].Value;
                return new ActivityBind(activityName, propertyName);
            }

            return null;
        }

        public static bool GetFeatureSource(string fs, out string featureSource)
        {
            featureSource = string.Empty;
            if (string.IsNullOrEmpty(fs)) return false;
            string pattern = @"Library://([^.]+).FeatureSource";
            Regex regex = new Regex(pattern, RegexOptions.IgnoreCase);
            if (regex.IsMatch(fs))
            {
                featureSource = regex.Match(fs).Groups[1].Value;
                return true;
            }
            return false;
        }

        public static bool GetFeatureClass(string fc, out string featureSource, out string schema, out string featureClass)
        {
            featureSource = string.Empty; 
            schema = string.Empty;
            featureClass = string.Empty;
            if (string.IsNullOrEmpty(fc)) return false;
            // Group 1 is the schema, group 2 the class and group 3 the source; the pattern is not
            // anchored, so it may match inside longer text.
            string pattern = @"([^:]+):([^@]+)@Library://([^.]+).FeatureSource";
            Regex regex = new Regex(pattern, RegexOptions.IgnoreCase);
            if (regex.IsMatch(fc))
            {
                featureSource = regex.Match(fc).Groups[3].Value;
                schema = regex.Match(fc).Groups[1].Value;
                featureClass = regex.Match(fc).Groups[2].Value;
                return true;
            }
            return false;
        }
    }
}
