/*
 * Type converters for property-grid values that wrap each parsed value in a SurveyProperty and map
 * blank text or the localized null marker to a parameterless SurveyProperty. EnumStringConverter
 * limits input to a fixed list taken from the property's CollectionStringAttribute and caches that
 * list. The Long and Byte converters leave parsing to their Int64Converter and ByteConverter
 * bases. In each converter, ConvertTo turns a value into text with ToString and routes a
 * SurveyProperty target back through ConvertFrom.
 */
using System;
using System.Globalization;
using System.Collections;
using System.ComponentModel;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    [System.Security.Permissions.HostProtection(System.Security.Permissions.SecurityAction.LinkDemand, SharedState = true)]
    public class EnumStringConverter : StringConverter
    {

        /// <summary>
        /// Returning true here and in GetStandardValuesExclusive makes the grid offer a drop-down
        /// that accepts only the listed values.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            return true;
        }

        /// <summary>
        /// Maps each display string to its SurveyProperty. It is filled once per converter instance
        /// and then reused, so later calls do not rebuild it.
        /// </summary>
        Hashtable valKeys = new Hashtable();
        /// <summary>
        /// Returns an empty list when the property has no CollectionStringAttribute or the
        /// attribute has no values. Otherwise the null marker is added first when AddNullValue is
        /// set, then each string once; duplicates are skipped, so values A, B, A give two entries.
        /// The result comes from Hashtable values, so its order need not match the attribute's
        /// order.
        /// </summary>
        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            CollectionStringAttribute collection = context.PropertyDescriptor.Attributes[typeof(CollectionStringAttribute)]
                        as CollectionStringAttribute;
            if (collection == null || collection.Values.Count == 0)
            {
                return new System.ComponentModel.TypeConverter.StandardValuesCollection(new string[0]);
            }
                        
            if(valKeys.Count == 0)
            {
                ArrayList strVals = ((CollectionStringAttribute)collection).Values;
                if (collection.AddNullValue)
                    valKeys.Add(LocalizedStrings.GetString("NullUIString"), new SurveyProperty());
                foreach (string val in strVals)
                {
                    if (valKeys[val] == null)
                        valKeys.Add(val, new SurveyProperty(false, val));
                }
            }
            return new System.ComponentModel.TypeConverter.StandardValuesCollection(valKeys.Values);
        }


        /// <summary>
        /// Text is trimmed before matching, but the base converter wraps the untrimmed text; e.g. "
        /// B " matches key B and yields a SurveyProperty holding " B ". Text not in the list throws
        /// ExcInvalidValueDataType. Blank text, the null marker, non-string input and an empty list
        /// all fall to the null case.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            SurveyProperty prop = null;
            if (value != null && value is string)
            {

                // Fills the cache when ConvertFrom runs before any drop-down has been shown.
                if (valKeys.Count == 0) GetStandardValues(context);                
                string nullVal = LocalizedStrings.GetString("NullUIString");
                string testVal = ((string)value).Trim();
                if (testVal.Length != 0 && testVal != nullVal && valKeys.Count != 0)
                {
                    if (valKeys[testVal] != null)
                            prop = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
                    else throw new Exception(string.Format(LocalizedStrings.GetString("ExcInvalidValueDataType"), testVal));
                }
            }
            // In the null case the value is rejected with ExcInvalidValueDataType when the
            // attribute forbids a null entry; otherwise it becomes a parameterless SurveyProperty.
            // A property with no attribute also gets the parameterless one.
            if (prop == null)
            {
                CollectionStringAttribute attr = context.PropertyDescriptor.Attributes[typeof(CollectionStringAttribute)]
                                as CollectionStringAttribute;
                if (attr != null && !attr.AddNullValue)
                {
                    throw new Exception(string.Format(LocalizedStrings.GetString("ExcInvalidValueDataType"), LocalizedStrings.GetString("NullUIString")));
                }
                prop = new SurveyProperty();
            }
            return prop;
        }


        /// <summary>
        /// Null values stay null. A string target uses the value's ToString, and a SurveyProperty
        /// target re-parses the value through ConvertFrom, which sends non-string input to the null
        /// case.
        /// </summary>
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, System.Type destinationType)
        {
            if (value == null) return null;
            Object returnVal = null;
            if (destinationType.Equals(typeof(string)))
            {
                returnVal = value.ToString();
            }
            else if (destinationType.Equals(typeof(SurveyProperty)))
            {
                returnVal = ConvertFrom(context, culture, value);
            }
            else returnVal = base.ConvertTo(context, culture, value, destinationType); 
            return returnVal;
        }
    }


    /// <summary>
    /// Uses the same null handling as EnumStringConverter but has no fixed list. Any non-blank text
    /// other than the null marker goes to Int64Converter, and its parse errors are not caught here.
    /// </summary>
    [System.Security.Permissions.HostProtection(System.Security.Permissions.SecurityAction.LinkDemand, SharedState = true)]
    public class LongDataConverter : Int64Converter
    {
        public LongDataConverter()
            : base()
        {
        }

        /// <summary>
        /// E.g. "42" yields a SurveyProperty holding 42 as a long, while "   " yields the
        /// parameterless form.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            SurveyProperty prop = null;
            if (value != null && value is string)
            {
                string nullVal = LocalizedStrings.GetString("NullUIString");
                string testVal = ((string)value).Trim();
                if (testVal.Length != 0 && testVal != nullVal)
                {
                    prop = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
                }
            }
            if (prop == null) prop = new SurveyProperty();

            return prop;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, System.Type destinationType)
        {
            if (value == null) return null;
            Object returnVal = null;
            if (destinationType.Equals(typeof(string)))
            {
                returnVal = value.ToString();
            }
            else if (destinationType.Equals(typeof(SurveyProperty)))
            {
                returnVal = ConvertFrom(context, culture, value);
            }
            else returnVal = base.ConvertTo(context, culture, value, destinationType);
            return returnVal;
        }
    }

    /// <summary>
    /// Byte counterpart of LongDataConverter. ByteConverter rejects text outside 0 to 255, so "300"
    /// raises from the base call rather than producing a property.
    /// </summary>
    [System.Security.Permissions.HostProtection(System.Security.Permissions.SecurityAction.LinkDemand, SharedState = true)]
    public class ByteDataConverter : ByteConverter
    {
        public ByteDataConverter()
            : base()
        {
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            SurveyProperty prop = null;
            if (value != null && value is string)
            {
                string nullVal = LocalizedStrings.GetString("NullUIString");
                string testVal = ((string)value).Trim();
                if (testVal.Length != 0 && testVal != nullVal)
                {
                    prop = new SurveyProperty(false, base.ConvertFrom(context, culture, value));
                }
            }
            if (prop == null) prop = new SurveyProperty();

            return prop;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, System.Type destinationType)
        {
            if (value == null) return null;
            Object returnVal = null;
            if (destinationType.Equals(typeof(string)))
            {
                returnVal = value.ToString();
            }
            else if (destinationType.Equals(typeof(SurveyProperty)))
            {
                returnVal = ConvertFrom(context, culture, value);
            }
            else returnVal = base.ConvertTo(context, culture, value, destinationType);
            return returnVal;
        }
    }
}
