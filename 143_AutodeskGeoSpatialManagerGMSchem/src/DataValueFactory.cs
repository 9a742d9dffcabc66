/*
 * Converts a text value into an FDO DataValue of a requested DataType. Convert installs a culture
 * on the current thread, parses the text with the .NET Parse method for that type, and wraps the
 * result in the matching FDO value class. The thread's culture is put back on both the success and
 * the failure paths. ToLob takes a string and returns a fixed byte array.
 */
using System;


using OSGeo.FDO.Schema;

using OSGeo.FDO.Expression;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor 
{ 
	public class DataValueFactory
	{				
		/// <summary>
		/// Convert to a FDO data value from a string
		/// </summary>		
		/// <param name="type"></param>
		/// <param name="value"></param>
		/// <returns></returns>		
		public static DataValue Convert(DataType type, string value)
		{
			// Saved so that both the normal path and the catch block can put the thread's culture
			// back.
			System.Globalization.CultureInfo savedCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
			// A new CultureInfo is built from the current culture's name and installed while
			// parsing. Every Parse call below reads the thread culture, so decimal separators and
			// date order follow it.
			System.Globalization.CultureInfo invCulture = new System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.ToString());
			System.Threading.Thread.CurrentThread.CurrentCulture = invCulture;

			DataValue ret = null;
			try
			{
				switch (type)
				{
					case DataType.DataType_Boolean:
						{
							// A null string yields a BooleanValue marked null through SetNull
							// rather than a C# null. Every case below follows the same pattern.
							if (value == null)
							{
								ret = new BooleanValue();
								ret.SetNull();
							}
							else
							{
								// Boolean.Parse accepts only "true" or "false" in any letter case,
								// with surrounding whitespace allowed; other text throws
								// FormatException.
								bool bo = Boolean.Parse(value);
								ret = new BooleanValue(bo);
							}
							break;
						}
					case DataType.DataType_Byte:
						{
							if (value == null)
							{
								ret = new ByteValue();
								ret.SetNull();
							}
							else
							{
								// Text out of byte range, such as "256", throws OverflowException,
								// which the catch rethrows after restoring the culture.
								byte bt = Byte.Parse(value);
								ret = new ByteValue(bt);
							}
							break;
						}
					case DataType.DataType_DateTime:
						{
							if (value == null)
							{
								ret = new DateTimeValue();
								ret.SetNull();
							}
							else
							{
								//Convert a FDO time|date|datetime type to value type.					
								if ((value.Contains("DATE")) || (value.Contains("TIME")) || (value.Contains("TIMESTAMP")))
								{
									Expression expr = Expression.Parse(value);
									// If the parsed expression is not a DateTimeValue, the text
									// is rejected with FormatException.
									DateTimeValue dt = expr as DateTimeValue; //Convert an Expression to DataValue
									if (dt == null)
										throw new FormatException();
									ret = dt;
								}
								else
								{
									DateTime dt = DateTime.Parse(value);									
									ret = new DateTimeValue(dt);
								}
							}
							break;
						}
					case DataType.DataType_Decimal:
						{
							if (value == null)
							{
								ret = new DecimalValue();
								ret.SetNull();
							}
							else
							{
								// The text is read as a double, so DecimalValue receives the value
								// at double precision.
								double dbl = Double.Parse(value);
								ret = new DecimalValue(dbl);
							}
							break;
						}
					case DataType.DataType_Double:
						{
							if (value == null)
							{
								ret = new DoubleValue();
								ret.SetNull();
							}
							else
							{
								double dbl = Double.Parse(value);
								ret = new DoubleValue(dbl);
							}
							break;
						}
					case DataType.DataType_Int16:
						{
							if (value == null)
							{
								ret = new Int16Value();
								ret.SetNull();
							}
							else
							{
								short sh = Int16.Parse(value);
								ret = new Int16Value(sh);
							}
							break;
						}
					case DataType.DataType_Int32:
						{
							if (value == null)
							{
								ret = new Int32Value();
								ret.SetNull();
							}
							else
							{
								int i = Int32.Parse(value);
								ret = new Int32Value(i);
							}
							break;
						}
					case DataType.DataType_Int64:
						{
							if (value == null)
							{
								ret = new Int64Value();
								ret.SetNull();
							}
							else
							{
								long lg = Int64.Parse(value);
								ret = new Int64Value(lg);
							}
							break;
						}
					case DataType.DataType_Single:
						{
							if (value == null)
							{
								ret = new SingleValue();
								ret.SetNull();
							}
							else
							{
								float f = Single.Parse(value);
								ret = new SingleValue(f);
							}
							break;
						}
					case DataType.DataType_String:
						{
							if (value == null)
							{
								ret = new StringValue();
								ret.SetNull();
							}
							else
							{
								ret = new StringValue(value);
							}
							break;
						}
					default:
						// This exception is also caught below, so the culture is restored before
						// it propagates.
						throw new WarningException(LocalizedStrings.GetString("DataConverter.UnsupportedDataType"));//Unsupported data type
				}

				System.Threading.Thread.CurrentThread.CurrentCulture = savedCulture;
			}
			catch (Exception ex)
			{
				// Restores the culture before rethrowing any parse, overflow or unsupported-type
				// exception, so the thread keeps its original culture.
				System.Threading.Thread.CurrentThread.CurrentCulture = savedCulture;
				throw ex;
			}
			return ret;
		}

		/// <summary>
		/// Ignores its input and returns a new one-element array whose only byte is zero.
		/// </summary>
		public static byte[] ToLob(string input)
		{
			byte[] ret = new byte[1];
			return ret;
		}
	}

}
