using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Exceptions that can occur when saving a customization file.
	/// It typically wraps an internal System.IO.IOException
	/// </summary>
	public class FileSaveException : System.IO.IOException
	{
		public FileSaveException(string message, System.Exception inner) : base(message, inner)
		{}
	}

	/// <summary>
	/// Exceptions that can occur when opening the customization file.
	/// It typically wraps an internal System.IO.IOException
	/// </summary>
	public class FileOpenException : System.IO.IOException
	{
		public FileOpenException(string message, System.Exception inner) : base(message, inner)
		{}
	}

	internal class FileIncompatibleException : System.IO.IOException
	{
		public FileIncompatibleException()
		{}
	}

	/// <summary>
	/// Exceptions that can occur when creating a new element that has a valid
	/// ElementAlias in the customization file.
	///
	/// This exception can be because of either a duplicate within the same mneType
	/// (a core engine error). Or it can be an alias id naming conflict with another mneType.
	///
	/// Call IsAliasConflict to determine if the duplicate is due to a naming conflict
	///
	/// Call ConflictingAliasName to get the name that is conflicting. This is useful if
	/// the exception is that there was a naming conflict.
	/// </summary>
	public class DuplicateContainerException : System.ApplicationException
	{
		string m_conflictingAliasName;
		public DuplicateContainerException() : base() {}

		public DuplicateContainerException(string conflictingAliasName) : base()
		{
			m_conflictingAliasName = conflictingAliasName;
		}

		/// <summary>
		/// True if the exception occurred because of a naming conflict
		/// </summary>
		public bool IsAliasConflict { get { return (null != m_conflictingAliasName); } }
		
		public string ConflictingAliasName { get { return m_conflictingAliasName; } }
	}

	//////////////////////////////////////////////////////////////////////////////////
	// This is used by AutoCAD UI code

	// base type that is used to display lists of enumerated types in the UI
	// derive types from this to use it.
	public class EnumDescConverter : EnumConverter
	{
		/// <summary>
		/// Describes an enum value through its field name, so the value must be a named member of
		/// type; a combined flags value has no matching field.
		/// </summary>
		static public string GetEnumDescription ( Type type,  Enum value)
		{
			return GetEnumDescription(type, value.ToString());
		}

		/// <summary>
		/// name must be a public static field of type, otherwise GetField returns null. Without a
		/// DescriptionAttribute, the raw field name is shown.
		/// </summary>
		static public string GetEnumDescription ( Type type,  String name)
		{
			FieldInfo fi = type.GetField(name);

			DescriptionAttribute[] attributes =
				(DescriptionAttribute[])fi.GetCustomAttributes(
				typeof(DescriptionAttribute),false);

			// The attribute text is a resource key, not display text. Only the first description
			// is used.
			if ( attributes.Length > 0 )
			{
				return LocalAPIResources.GetString(attributes[0].Description);
			}
			else
			{
				return name;
			}
		}

		/// <summary>
		/// Reverse of GetEnumDescription. A field matches if its localized description equals
		/// description (ordinal, case-sensitive) or if its field name does. The first match in
		/// field order wins. If nothing matches, defaultResult is returned unchanged.
		/// </summary>
		static public Object GetEnumValue ( Type type,  String description, Object defaultResult )
		{
			FieldInfo[] fis = type.GetFields();

			foreach ( FieldInfo fi in fis )
			{
				DescriptionAttribute[] attributes =
					(DescriptionAttribute[])fi.GetCustomAttributes(
					typeof(DescriptionAttribute),false);

                if (attributes.Length > 0 && (string.Compare(LocalAPIResources.GetString(attributes[0].Description), description, false) == 0))
					return fi.GetValue(fi.Name);
                if (fi.Name == description)
                    return fi.GetValue(fi.Name);
			}

			return defaultResult;
		}

		public EnumDescConverter ( Type type ) : base (type)
		{
		}

		public override object ConvertTo (
			ITypeDescriptorContext context, 
			CultureInfo culture, 
			object value, 
			Type destinationType )
		{
			// Only string output is handled here; every other destination type falls through to
			// EnumConverter.
			if ( destinationType == typeof(string) )
			{
				if (value is Enum)
				{
					return GetEnumDescription(EnumType, (Enum)value);
				}
				else
				if (value is String)
				{
					return GetEnumDescription(EnumType, (String)value);
				}
			}

			return base.ConvertTo (context, culture, value, destinationType);
		}

		public override object ConvertFrom(
			ITypeDescriptorContext context, 
			CultureInfo culture, 
			object value) 
		{
			if ( value is string ) 
			{
				// An unmatched string is passed back as the string itself rather than raising an
				// error, so callers can receive a string instead of an enum value.
				return GetEnumValue(EnumType, (String)value, value);
			} else if ( value is Enum ) {
				// Enum input produces its localized description, not an enum value.
				return GetEnumDescription(EnumType, (Enum)value);
			}
			else 
			{
				return base.ConvertFrom (context, culture, value);
			}
		}
	} // end of class EnumDescConverter

	/// <summary>
	/// Offers a narrowed choice list for DockableWindowOrient. The allowed entries are given by a
	/// private enum whose numbers must equal the matching DockableWindowOrient numbers, because
	/// they are converted by value.
	/// </summary>
	public class EnumDescConverterESWOrientLeftRight : EnumDescConverter{
		// The UI displaying the list of Dockable Window Orients ...
		// only permit these choices:
		private enum ESWOrientLeftRightIgnore {
			/// <summary>
			/// These numbers are cast straight to DockableWindowOrient. Renumbering either enum
			/// changes which orients appear.
			/// </summary>
			floating = 1,
			left = 4,
			right = 5,
			ignore = 6
		} 

		public EnumDescConverterESWOrientLeftRight ( Type type ) : base (type) {}

		public override TypeConverter.StandardValuesCollection GetStandardValues (ITypeDescriptorContext context)
		{
			// The list is built once and cached in Values. Later calls return the same collection
			// regardless of context.
			if (Values == null) {
				Array temp = Enum.GetValues(typeof (ESWOrientLeftRightIgnore));
				DockableWindowOrient [] items = new DockableWindowOrient[temp.Length];
				for ( int i=0; i<temp.Length; i++ )
					items[i] = (DockableWindowOrient)temp.GetValue(i);
				IComparer
				comparer =Comparer;
				if ( comparer != null )
				{
					// Sorting uses the base converter's comparer; with no comparer, the order of
					// the private enum is kept.
					Array.Sort(items,0,items.Length,comparer);
				}
				Values = new TypeConverter.StandardValuesCollection ( items );

			}
			return Values;
		}
	}

	/// <summary>
	/// This provides a comparator that produces a sorted list of ControlType enums
	/// that are valid in a toolbar.
	/// </summary>
	public class EnumDescConverterToolbarControlType : EnumDescConverter{
		
		public EnumDescConverterToolbarControlType ( Type type ) : base (type) {}

		// we only want to expose button types to the uI since the
		// current impl. of the rest of the UI doesn't support the
		// other types

		public override TypeConverter.StandardValuesCollection GetStandardValues (ITypeDescriptorContext context)
		{
			if (Values == null) {
				Array temp = Enum.GetValues(typeof (ControlType));
				ArrayList items = new ArrayList();
				for ( int i=0; (i<temp.Length); i++ ) 
				{
					ControlType controlType = (ControlType)temp.GetValue(i);
					// Only values below 5000, other than CustomControl, are offered. Any new
					// ControlType numbered 5000 or higher is hidden from the toolbar list
					// automatically.
					if ( (int)controlType < 5000
					    && controlType != ControlType.CustomControl)
						items.Add(controlType);
				}
				IComparer
					comparer =Comparer;
				if ( comparer != null )
				{
					items.Sort(comparer);
				}
				Values = new TypeConverter.StandardValuesCollection ( items );
			}
			return Values;
		}
	}

	/// <summary>
	/// This provides a comparator that produces a sorted list of ControlType enums
	/// that are known types. It is used by the MacroNode editor to display the list
	/// of known types.
	/// </summary>
	public class EnumDescConverterKnownControlType : EnumDescConverter{

		public EnumDescConverterKnownControlType ( Type type ) : base (type) {}

		public override TypeConverter.StandardValuesCollection GetStandardValues (ITypeDescriptorContext context)
		{
			if (Values == null)
			{
				Array clientIds = Enum.GetValues ( typeof (ControlType));
				// The array is one slot shorter than the enum because exactly one value,
				// CustomControl, is skipped. If CustomControl occurs other than once in
				// ControlType, this sizing no longer matches the loop.
				ControlType  [] items = new ControlType[clientIds.Length-1];
				int index=0;
				for ( int i=0; (i<clientIds.Length); i++ ) 
				{
					ControlType controlType = (ControlType)clientIds.GetValue(i);
					// Every ControlType except CustomControl is listed, including values 5000 and
					// above.
					if ( controlType != ControlType.CustomControl )
						items[index++]= controlType;
				}
				IComparer comparer =Comparer;
				if ( comparer != null )
				{
					Array.Sort(items,0,items.Length,comparer);
				}
				Values = new TypeConverter.StandardValuesCollection ( items );
			}
			return Values;
		}
	}
}
