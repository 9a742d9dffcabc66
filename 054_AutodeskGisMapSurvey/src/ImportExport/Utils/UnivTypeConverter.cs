/*
 * Converts values read from or written to LandXML between strings, enums, dates and numeric types
 * using culture-independent rules, so file text is read and written the same way on any locale.
 * ConvertToType chooses a branch by destination type. A null value, unparsable text or a
 * destination without a branch yields null rather than an exception. Numeric and Char sources go
 * through Convert, while other sources are parsed from their ToString text.
 */
using System;
using System.Globalization;
using System.Xml;
using System.Xml.Serialization;
using System.Collections;
using System.Reflection;

namespace Autodesk.Gis.Map.Survey.ImportExport.Utils
{
     /// <summary>
     /// Converts between basic types.  If data view requires non-standard conversions
     /// then the classes can be extended requiring less logic in the import/export processor.
     /// </summary>
     public sealed class UnivTypeConverter
     {
         /// <summary>
         /// Maps each enum Type to a Hashtable from text to member value; entries are added on
         /// first use and never removed.
         /// </summary>
         private static Hashtable CachedEnumVals = new Hashtable();
         
         /// <summary>
         /// This method attempts to convert the value to the specified type.  
         /// </summary>
         /// <param name="dest">Destination type.</param>
         /// <param name="value">The value to convert.</param>
         /// <returns></returns>
         public static object ConvertToType(Type dest, object value)
         {
             if (value == null)
             {
                 return null;
             }

             Type src = value.GetType();

             // Despite its name, this set covers every listed numeric type plus Char. These
             // sources go through Convert.ToXxx, which rounds fractions to the nearest integer
             // with ties to even (2.5 gives 2, 3.5 gives 4) and throws OverflowException when out
             // of range.
             bool isIntegerType = (src.Equals(typeof(Int16)) || 
                                  src.Equals(typeof(Int32)) ||
                                  src.Equals(typeof(Int64)) ||
                                  src.Equals(typeof(Double)) ||
                                  src.Equals(typeof(Decimal)) ||
                                  src.Equals(typeof(Single)) ||
                                  src.Equals(typeof(Byte)) ||
                                  src.Equals(typeof(Char)));
             
             // Big switch statement
             // Handle "From" Types

             if (dest.Equals(typeof(string)))
             {
                 // Handle "To" Types.
                 if (src.Equals(typeof(DateTime)))
                 {
                     return XmlConvert.ToString((DateTime)value, XmlDateTimeSerializationMode.Unspecified);
                 }
                 else if (src.Equals(typeof(Double)))
                 {
                     // XmlConvert writes XML Schema text regardless of culture: a Double of 1.5 is
                     // always "1.5", and Boolean true becomes "true" rather than "True".
                     return XmlConvert.ToString((Double)value);
                 }
                 else if (src.Equals(typeof(Decimal)))
                 {
                     return XmlConvert.ToString((Decimal)value);
                 }     
                 else if (src.Equals(typeof(Single)))
                 {
                     return XmlConvert.ToString((Single)value);
                 }
                 else if (src.Equals(typeof(Boolean)))
                 {
                     return XmlConvert.ToString((Boolean)value);
                 }
                 else if (src.IsEnum)
                 {
                     // A member decorated with XmlEnumAttribute is written under that attribute's
                     // name. Other members fall back to ToString, as do values that are not a
                     // single named member, for which GetField returns null.
                     FieldInfo field = value.GetType().GetField(value.ToString());
                     XmlEnumAttribute[] attrs = (field == null) ? new XmlEnumAttribute[0] : (XmlEnumAttribute[])field.GetCustomAttributes(typeof(XmlEnumAttribute), true);
                     if (attrs.Length > 0)
                     {
                         return attrs[0].Name;
                     }
                     else
                     {
                         return value.ToString();
                     }
                 }
                 else // ToString() is used.
                 {
                    return value.ToString();
                 }           
             }
             else if (dest.IsEnum)
             {
                 // "From" must be string
                 Hashtable values = (Hashtable)CachedEnumVals[dest];
                 if (values == null)
                 {
                     values = new Hashtable();
                     CachedEnumVals.Add(dest, values);
                     
                     //populate cache
                     FieldInfo[] fields = dest.GetFields();
                     XmlEnumAttribute[] attrs;
                     object enumVal;
                     foreach (FieldInfo info in fields) {
                        if (info.IsSpecialName == false) {
                            enumVal = info.GetValue(null);
                            attrs = (XmlEnumAttribute[])info.GetCustomAttributes(typeof(XmlEnumAttribute), true);
                            if (attrs.Length > 0)
                            {
                                values[attrs[0].Name] = enumVal;
                            }
                            // Each member is found by both its XML name and its member name. For
                            // example, a member Meter with XmlEnum("meter") matches "meter" and
                            // "Meter"; the lookup is case-sensitive, so "METER" yields null.
                            values[enumVal.ToString()] = enumVal;
                        }
                     }
                 }
                 // Unknown text is a missing key and returns null.
                 return values[value.ToString()];
             }
             else if (dest.Equals(typeof(DateTime)))
             {
                 DateTime tmpDate = DateTime.MinValue;

                 // Parsed with the invariant culture, and text without a zone is taken as local
                 // time. A failed parse returns null, not DateTime.MinValue.
                 if (DateTime.TryParse(value.ToString(), DateTimeFormatInfo.InvariantInfo, DateTimeStyles.AssumeLocal, out tmpDate))
                 {
                     return tmpDate;
                 }
                 else
                 {
                     return null;
                 }
             }
             else if (dest.Equals(typeof(long)))
             {
                 long tmpval = 0;
                 if (isIntegerType)
                 {
                     return Convert.ToInt64(value, NumberFormatInfo.InvariantInfo);
                 }
                 else if (Int64.TryParse(value.ToString(), System.Globalization.NumberStyles.Number, NumberFormatInfo.InvariantInfo, out tmpval))
                 {
                     return tmpval;
                 }
                 else
                 {
                     return null;
                 }
             }
             else if (dest.Equals(typeof(int)))
             {
                 int tmpval = 0;
                 if (isIntegerType)
                 {
                     return Convert.ToInt32(value, NumberFormatInfo.InvariantInfo);
                 }
                 else if (Int32.TryParse(value.ToString(), NumberStyles.Number, NumberFormatInfo.InvariantInfo, out tmpval))
                 {
                     return tmpval;
                 }
                 else
                 {
                     return null;
                 }
             }
             else if (dest.Equals(typeof(short)))
             {
                 Int16 tmpval = 0;
                 if (isIntegerType)
                 {
                     return Convert.ToInt16(value, NumberFormatInfo.InvariantInfo);
                 }
                 else if (Int16.TryParse(value.ToString(), NumberStyles.Number, NumberFormatInfo.InvariantInfo, out tmpval))
                 {
                     return tmpval;
                 }
                 else
                 {
                     return null;
                 }
             }
             else if (dest.Equals(typeof(double)))
             {
                 double tmpval = 0;
                 if (isIntegerType)
                 {
                     return Convert.ToDouble(value, NumberFormatInfo.InvariantInfo);
                 }
                 else if (Double.TryParse(value.ToString(), NumberStyles.Number | NumberStyles.AllowExponent, NumberFormatInfo.InvariantInfo, out tmpval))
                 {
                     return tmpval;
                 }
                 else
                 {
                     return null;
                 }
             }
             else if (dest.Equals(typeof(Decimal)))
             {
                 decimal tmpval = new Decimal(0);
                 if (isIntegerType)
                 {
                     return Convert.ToDecimal(value, NumberFormatInfo.InvariantInfo);
                 }
                 else if (Decimal.TryParse(value.ToString(), NumberStyles.Number, NumberFormatInfo.InvariantInfo, out tmpval))
                 {
                     return tmpval;
                 }
                 else
                 {
                     return null;
                 }
             }
             else if (dest.Equals(typeof(Single)))
             {
                 float tmpval = 0;
                 if (isIntegerType)
                 {
                     return Convert.ToSingle(value, NumberFormatInfo.InvariantInfo);
                 }
                 else if (Single.TryParse(value.ToString(), NumberStyles.Number | NumberStyles.AllowExponent, NumberFormatInfo.InvariantInfo, out tmpval))
                 {
                     return tmpval;
                 }
                 else
                 {
                     return null;
                 }
             }
             else if (dest.Equals(typeof(Char)))
             {
                 Char tmpval = '\0';
                 if (isIntegerType)
                 {
                     return Convert.ToChar(value, NumberFormatInfo.InvariantInfo);
                 }
                 else if (Char.TryParse(value.ToString(), out tmpval))
                 {
                     return tmpval;
                 }
                 else
                 {
                     return null;
                 }
             }
             else if (dest.Equals(typeof(Byte)))
             {
                 Byte tmpval = 0;
                 if (isIntegerType)
                 {
                     // A numeric 300 throws OverflowException here, while the text "300" fails the
                     // parse below and gives null.
                     return Convert.ToByte(value, NumberFormatInfo.InvariantInfo);
                 }
                 else if (Byte.TryParse(value.ToString(), NumberStyles.Number, NumberFormatInfo.InvariantInfo, out tmpval))
                 {
                     return tmpval;
                 }
                 else
                 {
                     return null;
                 }
             }
             else 
             {
                 // The default is no conversion
                 return null;
             }
         }
     }
}
