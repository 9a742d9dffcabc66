using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using System.Resources;

namespace Autodesk.Gis.Map.Workflow.Services.Utilities
{
    public class EnumTypeConverter : EnumConverter
    {
        /// <summary>
        /// Maps localized display text back to its enum value for one culture.
        /// </summary>
        private class ResourceHash : Dictionary<string, object>
        {
        }

        private ResourceManager resourceManager;
        /// <summary>
        /// Built on first use for each culture and then cached. Resource changes made later are not
        /// picked up.
        /// </summary>
        private Dictionary<CultureInfo, ResourceHash> resourceTables = new Dictionary<CultureInfo, ResourceHash>();

        public EnumTypeConverter(Type type, ResourceManager resourceManager)
            : base(type)
        {
            this.resourceManager = resourceManager;
        }

        private ResourceHash GetResourceHash(CultureInfo culture)
        {
            ResourceHash rshash = null;

            if (culture == null)
            {
                // A null culture is treated as the current UI culture, both when looking up and
                // when caching.
                culture = CultureInfo.CurrentUICulture;
            }

            // Find resource and insert it into the hashtable keyed by culture
            //
            if (resourceTables.TryGetValue(culture, out rshash))
            {
                return rshash;
            }

            rshash = new ResourceHash();

            foreach (object e in GetStandardValues())
            {
                string text = GetValueText(culture, e);
                if (text != null)
                {
                    // If two values share the same text, the later one wins, so the earlier value
                    // can no longer be parsed from that text.
                    rshash[text] = e;
                }
            }

            resourceTables[culture] = rshash;
            return rshash;
        }

        private string GetValueText(CultureInfo culture, object value)
        {
            // Find out the enum type name and the enum value name to build the resource key in the form of "TypeName_ValueName"
            //
            Type valueType = value.GetType();
            // Key is built as "TypeName_ValueName". For example Color.Red gives "Color_Red". A
            // combined flags value gives its combined ToString text.
            string resourceKey = string.Format("{0}_{1}", valueType.Name, value.ToString());

            // Get the value name from the specified resources. Use resourceKey if null is returned.
            // This will happen in localization, where not every enum value has corresponding resource.
            //
            string localizedValueText = resourceManager.GetString(resourceKey, culture);
            if (localizedValueText == null)
            {
                // A missing resource shows the raw key, and because the hash is built with the
                // same text, that key still converts back.
                localizedValueText = resourceKey;
            }

            return localizedValueText;
        }

        private object GetValue(CultureInfo culture, string text)
        {
            ResourceHash rshash = GetResourceHash(culture);
            object value = null;
            // Unknown text leaves value as null, and ConvertFrom then falls back to the base
            // EnumConverter parse.
            rshash.TryGetValue(text, out value);

            return value;
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            // This code is to convert the localized enum display text back into the enum instance.
            // Given string, look up the ResourceHash to find enum item and convert it there.
            // If it cannot be done, call the default implementation.
            //
            object result = null;

            if (value is string)
            {
                result = GetValue(culture, (string)value);
            }

            if (result == null)
            {
                return base.ConvertFrom(context, culture, value);
            }
            else
            {
                return result;
            }
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // This code is to convert the enum instance into the localized enum display text.
            // Given enum instance, look up the resource manager to find the localized version and convert it there.
            // If it cannot be done, call the default implementation.
            //
            if ((value != null) && (destinationType == typeof(string))) 
            {
                return GetValueText(culture, value);
            }
            else 
            {
                return base.ConvertTo(context, culture, value, destinationType);
            }
        }

        public static string ConvertToString(Enum value)
        {
            // Produces localized text only if the enum type has this converter registered, for
            // example through TypeConverterAttribute.
            TypeConverter converter = TypeDescriptor.GetConverter(value.GetType());
            return converter.ConvertToString(value);
        }

        public static Dictionary<Enum, string> GetValues(Type enumType, CultureInfo culture)
        {
            // first get values of enum type, then convert to string.
            Dictionary<Enum, string> values = new Dictionary<Enum, string>();
            TypeConverter converter = TypeDescriptor.GetConverter(enumType);

            foreach (Enum value in Enum.GetValues(enumType))
            {
                // The dictionary key is the boxed enum value, so values that share a number
                // collapse into one entry.
                values[value] = converter.ConvertToString(null, culture, value);
            }

            return values;
        }
    }

}
