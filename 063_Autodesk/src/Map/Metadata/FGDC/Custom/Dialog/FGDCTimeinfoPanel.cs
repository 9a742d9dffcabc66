/*
 * Edits one grid cell's timeinfo element as one of three kinds: a single date, several dates or a
 * date range. LoadTimeInfoType deserializes the cell's element, checks the radio button for the
 * kind it finds and fills that kind's boxes. SaveTimeInfoType builds a new timeinfoType from the
 * checked kind alone, serializes it into the same cell value and refreshes the cell's display
 * text. SaveTimeInfoType writes into the cell value LoadTimeInfoType kept, so without that earlier
 * call it returns null. Entering a radio button or a box raises MetadataElementSelected with an
 * FGDC element name.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// The time period information panel of FGDCTimeinfoEditor: a single date, multiple dates (one per line) or a
    /// range of dates, each with its time, edited on the timeinfo element of the cell.
    /// </summary>
    public class FGDCTimeinfoPanel : UserControl
    {
        public event MetadataElementSelectedHanlder MetadataElementSelected;

        /// <summary>
        /// Single is checked from the start, so an item LoadTimeInfoType does not recognize leaves
        /// the panel on a single date.
        /// </summary>
        readonly RadioButton _single = new RadioButton { Text = "Single date", Checked = true, AutoSize = true };
        readonly RadioButton _multiple = new RadioButton { Text = "Multiple dates", AutoSize = true };
        readonly RadioButton _range = new RadioButton { Text = "Range of dates", AutoSize = true };
        /// <summary>
        /// Each box's Name is the FGDC element it edits, and AddRow reports that name when the box
        /// gets focus.
        /// </summary>
        readonly TextBox _date = new TextBox { Name = "caldate" };
        readonly TextBox _time = new TextBox { Name = "time" };
        /// <summary>
        /// Holds one date per line, written as the date, a space and an optional time.
        /// </summary>
        readonly TextBox _dates = new TextBox { Name = "mdattim", Multiline = true, Height = 60 };
        readonly TextBox _begdate = new TextBox { Name = "begdate" };
        readonly TextBox _begtime = new TextBox { Name = "begtime" };
        readonly TextBox _enddate = new TextBox { Name = "enddate" };
        readonly TextBox _endtime = new TextBox { Name = "endtime" };
        DataGridViewCustomEditingValue _editValue;

        public FGDCTimeinfoPanel()
        {
            TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoScroll = true };
            // All three radio buttons sit in this one table, so checking one unchecks the others
            // and only one kind is checked at a time.
            table.Controls.Add(_single); table.SetColumnSpan(_single, 2);
            // A label and a box fill the table's two columns, so each AddRow call adds one row,
            // while the radio buttons span both columns.
            AddRow(table, "Date", _date); AddRow(table, "Time", _time);
            table.Controls.Add(_multiple); table.SetColumnSpan(_multiple, 2);
            AddRow(table, "Dates (date time, one a line)", _dates);
            table.Controls.Add(_range); table.SetColumnSpan(_range, 2);
            AddRow(table, "Beginning date", _begdate); AddRow(table, "Beginning time", _begtime);
            AddRow(table, "Ending date", _enddate); AddRow(table, "Ending time", _endtime);
            Controls.Add(table);
            // The radio buttons report their grouping elements rather than a single field.
            _single.Enter += (s, e) => Fire("sngdate");
            _multiple.Enter += (s, e) => Fire("mdattim");
            _range.Enter += (s, e) => Fire("rngdates");
        }

        void AddRow(TableLayoutPanel table, string label, TextBox box)
        {
            box.Width = 200;
            // The lambda captures this box, so each box reports its own Name.
            box.Enter += (s, e) => Fire(box.Name);
            table.Controls.Add(new Label { Text = label, AutoSize = true });
            table.Controls.Add(box);
        }

        void Fire(string elementName)
        {
            if (MetadataElementSelected != null) MetadataElementSelected(this, new MetadataElementSelectedEventArgs(elementName));
        }

        /// <summary>The text the cell shows: the date, the dates or the range.</summary>
        public string DisplayValue
        {
            get
            {
                // The lines "a" and "b" display as "a, b". A range with dates X and Y shows "X -
                // Y", leaving the times out.
                if (_multiple.Checked) return string.Join(", ", _dates.Lines);
                if (_range.Checked) return _begdate.Text + " - " + _enddate.Text;
                // Single date is also the fallback when no button is checked.
                return _date.Text;
            }
        }

        public void LoadTimeInfoType(DataGridViewCustomEditingValue editValue)
        {
            _editValue = editValue;
            timeinfoType info = Helper.Deserialize(editValue, typeof(timeinfoType)) as timeinfoType;
            // A null result or a null item matches no branch and leaves every control as it was.
            object item = info == null ? null : info.Item;
            if (item is mdattimType)
            {
                _multiple.Checked = true;
                List<string> lines = new List<string>();
                // A multiple-dates item with no sngdate array loads as an empty list.
                foreach (sngdateType d in ((mdattimType)item).sngdate ?? new sngdateType[0])
                    lines.Add(string.IsNullOrEmpty(d.time) ? d.caldate : d.caldate + " " + d.time);
                _dates.Lines = lines.ToArray();
            }
            else if (item is rngdatesType)
            {
                rngdatesType r = (rngdatesType)item;
                _range.Checked = true;
                _begdate.Text = r.begdate; _begtime.Text = r.begtime; _enddate.Text = r.enddate; _endtime.Text = r.endtime;
            }
            else if (item is sngdateType)
            {
                _single.Checked = true;
                _date.Text = ((sngdateType)item).caldate; _time.Text = ((sngdateType)item).time;
            }
        }

        /// <summary>Writes the chosen kind of date into the cell's timeinfo element and returns the cell's value.</summary>
        public DataGridViewCustomEditingValue SaveTimeInfoType()
        {
            timeinfoType info = new timeinfoType();
            if (_multiple.Checked)
            {
                List<sngdateType> dates = new List<sngdateType>();
                foreach (string line in _dates.Lines)
                {
                    // Splits into at most two parts at the first space, so "D T x" gives the date
                    // "D" and the time "T x". A blank line gives no parts and is skipped.
                    string[] parts = line.Trim().Split(new[] { ' ' }, 2, StringSplitOptions.RemoveEmptyEntries);
                    if (parts.Length == 0) continue;
                    // A line with only a date gets a null time, so no time element is written for
                    // it.
                    dates.Add(new sngdateType { caldate = parts[0], time = parts.Length > 1 ? parts[1] : null });
                }
                info.Item = new mdattimType { sngdate = dates.ToArray() };
            }
            else if (_range.Checked)
                info.Item = new rngdatesType { begdate = _begdate.Text, begtime = Helper.ValidateString(_begtime.Text), enddate = _enddate.Text, endtime = Helper.ValidateString(_endtime.Text) };
            else
                info.Item = new sngdateType { caldate = _date.Text, time = Helper.ValidateString(_time.Text) };
            // Writes into the cell value kept by LoadTimeInfoType. The display text comes from the
            // controls and is set only when that value exists.
            Helper.Serialize(_editValue, info, typeof(timeinfoType));
            if (_editValue != null) _editValue.DisplayValue = DisplayValue;
            return _editValue;
        }
    }
}
