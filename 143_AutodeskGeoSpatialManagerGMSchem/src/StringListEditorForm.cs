/*
 * Runs a dialog where the user types a property's value list, one value per line, and checks each
 * value against the data type before closing with OK. ValueList splits the text box into values,
 * and its setter joins a list back into the text. Validation parses each value with the matching
 * .NET type. For string properties it records the longest value in NewStringLength and sets
 * IsNeedUpdateStringLength when a value exceeds the given maximum. The caller reads these after
 * the dialog returns.
 */
using OSGeo.FDO.Common;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Geometry;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System;
using Exception = System.Exception;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// This dialog allows user to edit valuelist for property
    /// </summary>
    public partial class StringListEditorForm : Form
    {
        #region ---- variables----
        /// <summary>
        /// maxLength is the property's current string length limit. newStringLength starts from it
        /// and grows to the longest value found during validation.
        /// </summary>
        private DataType dataType = DataType.DataType_String;
        private int       maxLength = 1;
        private bool    updateStringLength;
        private int newStringLength = 1;
        /// <summary>
        /// When false, the property already exists, and values longer than maxLength are refused
        /// instead of widening the length.
        /// </summary>
        private bool    isCreate = true;
        
        #endregion

        #region ---- Constructors ----
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="dataType">data type of the property</param>
        public StringListEditorForm(DataType dataType, int maxLen, bool isCreate)
        {
            this.dataType = dataType;
            this.maxLength = maxLen;
			updateStringLength = false;
			newStringLength = maxLength;
            this.isCreate = isCreate;
			InitializeComponent();
        }

		/// <summary>
		/// The value list from the UI. 
		/// </summary>
		public List<string> ValueList
		{
			get
			{
				List<string> valueList = new List<string>();

				// Trim drops blank lines at the start and end, and RemoveEmptyEntries drops empty
				// lines in between, so a, an empty line, then b gives two values.
				string strValue = this.editorTextBox.Text.Trim();
				if (strValue != null)
				{
					valueList.AddRange(strValue.Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries));
				}
				return valueList;

			}
			set
			{
				if (value != null)
				{
					// A null list leaves the text as it was.
					this.editorTextBox.Text = String.Join(Environment.NewLine, value.ToArray());
				}
			}
		}

		/// <summary>
		/// Is need update string length.
		/// </summary>
		public bool IsNeedUpdateStringLength
		{
			get { return this.updateStringLength; }
		}

		/// <summary>
		/// New string length.
		/// </summary>
		public int NewStringLength
		{
			get { return this.newStringLength; }
		}

		#endregion

		private void okButton_Click(object sender, EventArgs e)
		{
			// The dialog closes only when every value passes; otherwise it stays open after
			// showing the error message.
			if (ValidateValueList())
			{
				this.DialogResult = DialogResult.OK;
				this.Close();
			}
		}

		/// <summary>
		/// Checks if the value in the value list is in the correct type
		/// </summary>
		private bool ValidateValueList()
		{
			// Reset on every call, so each OK press measures again from the original limit.
			updateStringLength = false;
			newStringLength = maxLength;
			List<string> tooLongerValues = new List<string>();
			foreach (string v in ValueList)
			{
				if (v == null || v.Length == 0)
				{
					continue;
				}
				bool isValid = false;
				decimal decimalValue;
				double doubleValue;
				float floatValue;
				short shortValue;
				int intValue;
				long longValue;
				byte byteValue;
				bool booleanValue;
				// to fix bug 339175
				System.Globalization.CultureInfo old_ci = System.Threading.Thread.CurrentThread.CurrentCulture;
				// Parsing runs under a new CultureInfo created from the current culture's name.
				// The original culture is restored on both the normal path and the exception path.
				System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.ToString());
				System.Threading.Thread.CurrentThread.CurrentCulture = ci;
				try
				{
					switch (dataType)
					{
						case DataType.DataType_Boolean:
							isValid = bool.TryParse(v, out booleanValue);
							break;
						case DataType.DataType_Byte:
							isValid = byte.TryParse(v, out byteValue);
							break;
						// A value that fails decimal parsing can still pass as a double. For
						// example, 1E5 is rejected by decimal's default number style but accepted
						// as a double.
						case DataType.DataType_Decimal:
							isValid = decimal.TryParse(v, out decimalValue);
							if (!isValid)
							{
								isValid = double.TryParse(v, out doubleValue);
							}
							break;
						case DataType.DataType_Double:
							isValid = double.TryParse(v, out doubleValue);
							break;
						case DataType.DataType_Int16:
							isValid = short.TryParse(v, out shortValue);
							break;
						case DataType.DataType_Int32:
							isValid = int.TryParse(v, out intValue);
							break;
						case DataType.DataType_Int64:
							isValid = long.TryParse(v, out longValue);
							break;
						case DataType.DataType_Single:
							isValid = float.TryParse(v, out floatValue);
							break;
						// String values are always valid. Each one longer than the running
						// newStringLength raises it, and each one longer than maxLength is listed.
						// Example: maxLength 5 with values abc and abcdefgh gives newStringLength
						// 8 and IsNeedUpdateStringLength true.
						case DataType.DataType_String:
							isValid = true;
							if (v.Length > newStringLength)
							{
								updateStringLength = true;
								newStringLength = v.Length;
							}
							if (v.Length > maxLength)
							{
								tooLongerValues.Add(v);
							}
							break;
					}
					System.Threading.Thread.CurrentThread.CurrentCulture = old_ci;
				}
				catch (Exception)
				{
					System.Threading.Thread.CurrentThread.CurrentCulture = old_ci;
				}
				// to fix bug 339175 end

				if (!isValid)
				{
					// The first invalid value stops validation with a message that names the value
					// and the localized type.
					string strType = null;
					switch (dataType)
					{
						case DataType.DataType_Boolean:
							strType = LocalizedStrings.GetString("DataType.Boolean");
							break;
						case DataType.DataType_Byte:
							strType = LocalizedStrings.GetString("DataType.Byte");
							break;
						case DataType.DataType_Decimal:
							strType = LocalizedStrings.GetString("DataType.Decimal");
							break;
						case DataType.DataType_Double:
							strType = LocalizedStrings.GetString("DataType.Double");
							break;
						case DataType.DataType_Int16:
							strType = LocalizedStrings.GetString("DataType.Int16");
							break;
						case DataType.DataType_Int32:
							strType = LocalizedStrings.GetString("DataType.Int32");
							break;
						case DataType.DataType_Int64:
							strType = LocalizedStrings.GetString("DataType.Int64");
							break;
						case DataType.DataType_Single:
							strType = LocalizedStrings.GetString("DataType.Single");
							break;
						case DataType.DataType_String:
							strType = LocalizedStrings.GetString("DataType.String");
							break;
						default:
							strType = LocalizedStrings.GetString("DataType.Unknown");
							break;
					}
					string sMsg = string.Format(LocalizedStrings.GetString("DataProperty.InvalidValue"), v, strType);
					MessageBox.Show(sMsg, LocalizedStrings.GetString("ListEditor.Error"));
					return false;
				}
			}

			// validate too longer values
			if (updateStringLength && !isCreate)
			{
				// Reached only for an existing property whose values exceed maxLength. The message
				// shows the limit and each too-long value, and the dialog stays open. For a new
				// property the longer length is accepted and reported through NewStringLength.
				StringBuilder sb = new StringBuilder(LocalizedStrings.GetString("ValueListTooLongWarning"));
				sb.Append("(");
				sb.Append(maxLength.ToString());
				sb.AppendLine("):");
				foreach (string value in tooLongerValues)
				{
					sb.AppendLine(value);
				}
				MessageBox.Show(sb.ToString(), LocalizedStrings.GetString("ListEditor.Error"));
				return false;
			}

			return true;
		}

		/// <summary>
		/// Closes without validating, so IsNeedUpdateStringLength and NewStringLength keep whatever
		/// the last OK press set.
		/// </summary>
		private void cancelButton_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
			this.Close();
		}
    }
}
