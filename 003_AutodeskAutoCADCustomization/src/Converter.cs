using System;
using System.Text;
using System.ComponentModel;               // For TypeConverter
using System.Globalization;				   // For CultureInfo
using System.Windows.Controls;             // For Orientation enum

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Defines a type converter for RibbonSplitButton.ListStyle property.
	/// </summary>
	public class RibbonSplitButtonListStyleConverter : DropdownListConvert
	{
        /// <summary>
		/// Initializes a new instance of the RibbonSplitButtonListStyleConverter class.
		/// </summary>
		public RibbonSplitButtonListStyleConverter()
		{
			// The list holds enum values; ConvertTo supplies the localized text shown for each.
			this.valueList.Add(RibbonSplitButtonListStyle.Icon);
            this.valueList.Add(RibbonSplitButtonListStyle.IconAndText);
            this.valueList.Add(RibbonSplitButtonListStyle.Descriptive);
		}

        /// <summary>
		/// This function converts list style values to language dependent strings.
		/// </summary>
        public override object ConvertTo(ITypeDescriptorContext context,
                 CultureInfo culture, object value, Type destinationType)
        {
            // check to see if we are being asked to return a string and that the value is of the proper type
            if (destinationType == typeof(string) && 
                value is RibbonSplitButtonListStyle)
            {
                // The resource key is built from the enum name, for example IconAndText gives
                // "PROP_Value_IconAndText", so renaming a member changes the key.
                return LocalAPIResources.GetString("PROP_Value_" + ((RibbonSplitButtonListStyle)value).ToString());
            }

            return base.ConvertTo(context, culture, value, destinationType);
        }

        /// <summary>
		/// This function converts language dependent list style values to a 
        /// list style value.
		/// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context,
                         CultureInfo culture, object value)
        {
            // Exact, case-sensitive match against the localized strings; culture is not used here.
            // Text that matches none of them goes to the base converter.
            if (value.GetType() == typeof(string))  
            {
                if ((string)value == LocalAPIResources.GetString("PROP_Value_Icon"))
                {
                    return RibbonSplitButtonListStyle.Icon;
                }
                if ((string)value == LocalAPIResources.GetString("PROP_Value_" + RibbonSplitButtonListStyle.IconAndText.ToString()))
                {
                    return RibbonSplitButtonListStyle.IconAndText;
                }
                if ((string)value == LocalAPIResources.GetString("PROP_Value_Descriptive"))
                {
                    return RibbonSplitButtonListStyle.Descriptive;
                }
            }

            return base.ConvertFrom(context, culture, value); 
        }

    }

    
        
    /// <summary>
		/// Defines a type converter for FlyoutStyle property.
		/// </summary>
		public class FlyoutStyleConverter : DropdownListConvert
		{
            /// <summary>
            /// Initializes a new instance of the FlyoutStyleConverter class.
            /// </summary>
            public FlyoutStyleConverter()
            {
                // These values are the localized strings themselves, not enum values, so the
                // stored choice is display text for the current language.
                this.valueList.Add(LocalAPIResources.GetString("FlyoutStyle_Icon"));
                this.valueList.Add(LocalAPIResources.GetString("FlyoutStyle_IconAndText"));
                this.valueList.Add(LocalAPIResources.GetString("FlyoutStyle_Desc"));
                this.valueList.Add(LocalAPIResources.GetString("FlyoutStyle_Gallery"));
            }
        }

        /// <summary>
        /// Defines a type converter for ButtonStyle property.
        /// </summary>
        public class ButtonStyleConverter : DropdownListConvert
        {
            /// <summary>
            /// Initializes a new instance of the ButtonStyleConverter class.
            /// </summary>
            public ButtonStyleConverter()
            {
                // Same as above: the choices are localized strings.
                this.valueList.Add(LocalAPIResources.GetString("ButtonStyle_Execute"));
                this.valueList.Add(LocalAPIResources.GetString("ButtonStyle_Expand"));
            }
        }
    
        /// <summary>
		/// Defines a type converter for Orientation property. 
        /// We'll inherit from orientation to support localization.
		/// </summary>
		public class OrientationConverter : DropdownListConvert
		{
			/// <summary>
			/// Initializes a new instance of the OrientationConverter class.
			/// </summary>
			public OrientationConverter()
			{
				// Orientation here is the WPF System.Windows.Controls enum.
				this.valueList.Add(Orientation.Horizontal);
                this.valueList.Add(Orientation.Vertical);
			}

            /// <summary>
			/// This function converts orientation values to a language dependent strings.
			/// </summary>
            public override object ConvertTo(ITypeDescriptorContext context,
                     CultureInfo culture, object value, Type destinationType)
            {
                // check to see if we are being asked to return a string and that the value is of the proper type
                if (destinationType == typeof(string) && 
                    value is Orientation)
                {
                    // For example, Vertical gives the key "PROP_Value_Orientation_Vertical".
                    return LocalAPIResources.GetString("PROP_Value_Orientation_" + ((Orientation)value).ToString());
                }

                return base.ConvertTo(context, culture, value, destinationType);
            }

            /// <summary>
			/// This function converts language dependent orientation values to a 
            /// orientation value.
			/// </summary>
            public override object ConvertFrom(ITypeDescriptorContext context,
                             CultureInfo culture, object value)
            {
                // Exact, case-sensitive match against the localized names; anything else goes to
                // the base converter.
                if (value.GetType() == typeof(string))  
                {
                    if ((string)value == LocalAPIResources.GetString("PROP_Value_Orientation_Horizontal"))
                    {
                        return Orientation.Horizontal;
                    }
                    if ((string)value == LocalAPIResources.GetString("PROP_Value_Orientation_Vertical"))
                    {
                        return Orientation.Vertical;
                    }
                }

                return base.ConvertFrom(context, culture, value); 
            }
		}

    /// <summary>
    /// Defines a type converter for control properties.
    /// </summary>
    public class ControlConverter : DropdownListConvert
    {
        /// <summary>
        /// Initializes a new instance of the ControlConverter class.
        /// </summary>
        public ControlConverter()
        {
        }

    } // ControlConverter 

	
    
}     // Autodesk.AutoCAD.Customization
