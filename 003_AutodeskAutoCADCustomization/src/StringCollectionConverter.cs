/*
 * Converts a collection of strings to one comma-separated display string, and parses such a string
 * back into a string array, for property editing. Items that contain commas do not round-trip,
 * since parsing splits on every comma.
 */
namespace Autodesk.AutoCAD.Customization 
{
	using System;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Globalization;
	using System.Windows.Forms;
	using System.Collections;
	using System.Text;

	internal class StringCollectionConverter : CollectionConverter
	{
		public override Object ConvertTo(ITypeDescriptorContext context,
						CultureInfo culture,	Object value, Type destinationType) 
		{

			if ((destinationType == typeof(System.String))) 
			{
				ICollection col = value as ICollection;
				
				if (col != null) 
				{
					StringBuilder strBld = new StringBuilder(col.Count * 10);

					// Each element is cast to string, so the collection must hold only strings.
					foreach(string s in col)
					{
						if (strBld.Length > 0)
							strBld.Append(", ");
						strBld.Append(s);
					}

					return strBld.ToString();

				}
			}
			return base.ConvertTo(context,culture, value,destinationType);
		}

		public override System.Object ConvertFrom(ITypeDescriptorContext context,
						CultureInfo culture, Object value)
		{
			string source = value as string;

			if (source != null) {
				
				// For example, " a, ,b," splits into four pieces, keeps "a" and "b", and marks the
				// blanks null, so the second pass copies only the two kept ones; an empty string
				// yields an empty array.
				string[] items = source.Split(new char[] { ',' });
				int itemCount = 0;
				int i;

				// Trim whitespace
				for (i = 0; i < items.Length; i++)
				{
					string entry = items[i].Trim();

					if(entry.Length > 0)
					{
						items[i] = entry;
						itemCount++;
					}
					else
					{
						items[i] = null;
					}
				}

				string[] trimmedItems = new string [itemCount];
				itemCount = 0;

				for (i = 0; i < items.Length; i++)
				{
					if (items[i] != null)
					{
						trimmedItems[itemCount] = items[i];
						itemCount++;
					}
				}
				
				return trimmedItems;
			}

			return base.ConvertFrom(context,culture,value);
		}
	}

}
