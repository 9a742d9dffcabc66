/*
 * Combo box grid cell that shows a value missing from its Items list as plain text; all other
 * values use the standard combo cell formatting.
 */
using System;
using System.Linq;

using Autodesk.Gis.Map.DataGrid.UI.GridView;
using System.Windows.Forms;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.Release;

namespace Autodesk.Gis.Map.DataGrid.UI
{
  internal class DataGridViewComboBoxCellOverride : DataGridViewComboBoxCell
  {
    public DataGridViewComboBoxCellOverride()
    {
    }

    protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, System.ComponentModel.TypeConverter valueTypeConverter, System.ComponentModel.TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
    {
      // The base combo cell treats a value that is not in Items as invalid, so such a value is
      // formatted with ToString instead. Null falls through to the base formatting.
      if (value != null && !Items.Contains(value))
      {
        return value.ToString();
      }
      return base.GetFormattedValue(value, rowIndex, ref cellStyle, valueTypeConverter, formattedValueTypeConverter, context);
    }

  }
}
