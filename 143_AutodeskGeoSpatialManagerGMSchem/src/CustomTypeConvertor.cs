/*
 * Provides property-grid converters that map display strings to stored values through two parallel
 * lists, stringList and valueList, where index i of one matches index i of the other. The base
 * class answers drop-down queries from valueList. It turns typed text into the value at the same
 * index, and turns a value back into its text by searching valueList with compare. Subclasses fill
 * the lists in their constructors for fixed choices such as multiplicity and delete rule. The
 * class-name converter fills them instead in initializeListFromContext, which the conversions call
 * while a list is still null.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;
using OSGeo.FDO.Common;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Geometry;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Windows;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class CustomTypeConverter : TypeConverter
    {
        /// <summary>
        /// stringList[i] is the text shown for valueList[i], so subclasses must keep both lists the
        /// same length and order.
        /// </summary>
        protected List<string> stringList;
        protected List<object> valueList;
        /// <summary>
        /// Both flags start true, so by default the grid shows a drop-down and accepts only the
        /// listed values.
        /// </summary>
        protected bool supportsValueExclusive;
        protected bool supportsStandardValues;
        /// <summary>
        /// The value type this converter handles. When it is null, both custom conversions are
        /// skipped and the base TypeConverter handles everything.
        /// </summary>
        protected Type customType;
        
        public CustomTypeConverter()
        {
            this.supportsValueExclusive= true;
            this.supportsStandardValues = true;
            customType = null;
        }

        /// <summary>
        /// The equality test ConvertTo uses while searching valueList. Subclasses override it when
        /// values need another comparison.
        /// </summary>
        public virtual bool compare(object object1, object object2)
        {
            return object1.Equals(object2);
        }

        /// <summary>
        /// Override this function if the type T in the TypeConverter is the outter most type that the user will assign the
        /// value.
        /// </summary>
        public virtual object cast(object o)
        {
            return o;
        }

        /// <summary>
        /// Override this function if you do not want to pass the list used for display in constructor.
        /// This function is called before ConvertFrom or ConvertTo is called.
        /// </summary>
        public virtual void initializeListFromContext(ITypeDescriptorContext context)
        {
        }

        /// <summary>
        /// if this variable supports the either the standardvalues or the typedvalues.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return supportsStandardValues;
        }
        /// <summary>
        /// if this variable can only be exclusively editted in standard list or in typed values.
        /// </summary>
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            return supportsValueExclusive;
        }

        /// <summary>
        /// Returns the stored values when a list exists and falls back to the base implementation
        /// otherwise. It does not call initializeListFromContext.
        /// </summary>
        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            if (this.valueList != null)
            {
                return new StandardValuesCollection(valueList.ToArray());
            }
            return base.GetStandardValues(context);
        }

        /// <summary>
        /// Accepts any string source, even when customType is null. ConvertFrom passes strings it
        /// cannot match on to the base class.
        /// </summary>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            if (this.customType == destinationType)
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }
        /// <summary>
        /// This function is only called when user is typing to edit the value.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Looks the typed text up in stringList by exact, case-sensitive match and returns the
            // value at the same index through cast. The index is also checked against
            // valueList.Count. Text that is not found goes to the base converter. Example:
            // DeleteRuleTypeConverter maps its second string to DeleteRule_Prevent.
            if (this.customType != null && value is string)
            {
                if (stringList == null)
                {
                    initializeListFromContext(context);
                }
                if (this.stringList != null)
                {
                    int index = stringList.IndexOf((string)value);
                    if (index >= 0 && index < valueList.Count)
                    {
                        return cast(valueList[index]);
                    }
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        /// <summary>
        /// This function is called to paint the cell.
        /// </summary>
        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // Runs only when converting to string a non-null value whose runtime type is exactly
            // customType. The first valueList entry that compare accepts gives the string at the
            // same index; with no match, the base class converts.
            if (this.customType != null && typeof(string) == destinationType
                && value != null && this.customType == value.GetType())
            {
                if (this.valueList == null)
                {
                    initializeListFromContext(context);
                }
                if (this.valueList != null)
                {
                    for (int i = 0; i < valueList.Count; ++i)
                    {
                        if (compare(valueList[i], value))
                        {
                            return stringList[i];
                        }
                    }
                }
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }

    /// <summary>
    /// Offers the name of every class in the schema that holds the edited property's class.
    /// </summary>
    class DropDownAssocClassNameEditor : CustomTypeConverter
    {
        public DropDownAssocClassNameEditor() {
            this.customType = typeof(string);
        }

        /// <summary>
        /// Each child of the schema is cast directly to FeatureClass. The class name serves as both
        /// the display string and the value.
        /// </summary>
        public override void initializeListFromContext(ITypeDescriptorContext context)
        {
            this.stringList = new List<string>();
            this.valueList = new List<object>();
            Schema schema =  ((context.Instance as AssociationPropertyAttributesCollection).Owner.WeakParent.Parent as Schema);
            FeatureClass owner = (FeatureClass)(context.Instance as AssociationPropertyAttributesCollection).Owner.WeakParent;
            foreach (Item i in schema.Children)
            {
                FeatureClass fc = (FeatureClass)i;
                valueList.Add(fc.Name);
                this.stringList.Add(fc.Name);
            }
        }

        /// <summary>
        /// Rebuilds both lists on every request, so the drop-down reflects the schema's classes at
        /// the moment it opens.
        /// </summary>
        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            initializeListFromContext(context);
            
            return new StandardValuesCollection(valueList.ToArray());
        }
    }

    /// <summary>
    /// The strings are also the values, so the stored ReverseMultiplicity is the localized text
    /// itself: either the zero choice or the one choice.
    /// </summary>
    class ReverseMultipicityTypeConverter : CustomTypeConverter
    {
        public ReverseMultipicityTypeConverter() {
            this.customType = typeof(string);
            this.stringList = new List<string>(new string[2] { LocalizedStrings.GetString("AssocProperty.ReverseMulti_Zero"), LocalizedStrings.GetString("AssocProperty.ReverseMulti_One") });
            this.valueList = new List<object>();
            foreach (string s in stringList) {
                this.valueList.Add(s);
            }
        }
    }

    /// <summary>
    /// As above, the stored Multiplicity is the localized text for one or for many.
    /// </summary>
    class MultipicityTypeConverter : CustomTypeConverter
    {
        public MultipicityTypeConverter() {
            this.customType = typeof(string);
            this.stringList = new List<string>(new string[2] { LocalizedStrings.GetString("AssocProperty.Multi_One"), LocalizedStrings.GetString("AssocProperty.Multi_M") });
            this.valueList = new List<object>();
            foreach (string s in stringList)
            {
                this.valueList.Add(s);
            }
        }
    }

    /// <summary>
    /// Maps three localized labels to the DeleteRule values in the same order: cascade, prevent,
    /// break.
    /// </summary>
    class DeleteRuleTypeConverter : CustomTypeConverter
    {
        public DeleteRuleTypeConverter()
        {
            this.customType = typeof(DeleteRule);
            this.stringList = new List<string>();
            this.stringList.Add(LocalizedStrings.GetString("DeleteRule.Cascade"));
            this.stringList.Add(LocalizedStrings.GetString("DeleteRule.Prevent"));
            this.stringList.Add(LocalizedStrings.GetString("DeleteRule.Break"));
            this.valueList = new List<object>();
            this.valueList.Add(DeleteRule.DeleteRule_Cascade);
            this.valueList.Add(DeleteRule.DeleteRule_Prevent);
            this.valueList.Add(DeleteRule.DeleteRule_Break);
        }

        /// <summary>
        /// Compares the two boxed values by their integer form.
        /// </summary>
        public override bool compare(object object1, object object2)
        {
            return (int)object1 == (int)object2;
        }
    }
}
