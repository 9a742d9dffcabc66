using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Grid cell whose value is a DateTime. It is displayed with the short date format "d" and
    /// edited through DataPropertyDateEditingControl.
    /// </summary>
    class DataPropertyDateGridCell : DataGridViewTextBoxCell
    {
        public DataPropertyDateGridCell()
        {
            this.Style.Format = "d";
        }

        public override void InitializeEditingControl(int rowIndex, object
            initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            // Set the value of the editing control for the current cell.
            base.InitializeEditingControl(rowIndex, initialFormattedValue,
                dataGridViewCellStyle);

            // Store the value of the current cell.
            DataPropertyDateEditingControl ctl = DataGridView.EditingControl as DataPropertyDateEditingControl;

            // A null, empty or unparseable value does not fail. The editor starts at the current
            // date and time instead, so "abc" opens at DateTime.Now. Parsing uses the current
            // culture, because TryParse is given no format provider.
            if (this.Value == null || this.Value.ToString().Length == 0)
            {
                ctl.Value = DateTime.Now;
            }
            else
            {
                DateTime date;
                if (DateTime.TryParse(this.Value.ToString(), out date))
                {
                    ctl.Value = date;
                }               
                else
                {
                    ctl.Value = DateTime.Now;
                }

            }
        }

        public override Type EditType
        {
            get
            {
                // Return the type of the editing control that this cell uses.
                return typeof(DataPropertyDateEditingControl);
            }
        }

        public override Type ValueType
        {
            get
            {
                // Return the type of the value that this cell contains.
                return typeof(DateTime);
            }
        }
    }
}
