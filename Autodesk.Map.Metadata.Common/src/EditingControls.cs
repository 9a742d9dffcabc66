// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (the property grid's date and number
// editing controls, and the text and choice editors whose value a standard builds), for their callers in 063 and 123.
using System;
using System.Globalization;
using System.Windows.Forms;

namespace Autodesk.Map.Metadata.Common.UI
{
    /// <summary>A date cell's editor: a date picker whose Value the handler reads.</summary>
    public class DataGirdViewCalendarEditingControl : DateTimePicker, IDataGridViewEditingControl
    {
        /// <summary>
        /// True once the picker's value has changed since the grid last called
        /// PrepareEditingControlForEdit. OnValueChanged sets it, PrepareEditingControlForEdit
        /// clears it, and the grid reads and writes it through EditingControlValueChanged.
        /// </summary>
        bool _changed;

        /// <summary>
        /// Short format shows only the date part, which matches the ToShortDateString text that
        /// EditingControlFormattedValue returns.
        /// </summary>
        public DataGirdViewCalendarEditingControl() { Format = DateTimePickerFormat.Short; }

        /// <summary>
        /// Records the change and marks the grid's current cell dirty, so the grid commits the
        /// picker's value when the edit ends. The null check covers a picker that no grid owns yet.
        /// </summary>
        protected override void OnValueChanged(EventArgs e)
        {
            base.OnValueChanged(e);
            _changed = true;
            if (EditingControlDataGridView != null) EditingControlDataGridView.NotifyCurrentCellDirty(true);
        }

        public DataGridView EditingControlDataGridView { get; set; }
        /// <summary>
        /// Reading gives the current-culture short date text. Writing takes effect only for a
        /// string that DateTime.TryParse accepts, so a non-string or text like "not a date" leaves
        /// Value as it was.
        /// </summary>
        public object EditingControlFormattedValue { get { return Value.ToShortDateString(); } set { DateTime d; if (value is string && DateTime.TryParse((string)value, out d)) Value = d; } }
        public int EditingControlRowIndex { get; set; }
        public bool EditingControlValueChanged { get { return _changed; } set { _changed = value; } }
        public Cursor EditingPanelCursor { get { return Cursors.Default; } }
        public bool RepositionEditingControlOnValueChange { get { return false; } }
        public void ApplyCellStyleToEditingControl(DataGridViewCellStyle style) { Font = style.Font; }
        /// <summary>
        /// The picker takes a key only when the grid does not want it, so the grid keeps the
        /// navigation keys it claims.
        /// </summary>
        public bool EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey) { return !dataGridViewWantsInputKey; }
        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context) { return EditingControlFormattedValue; }
        /// <summary>
        /// Initialising the control sets the value and so sets the flag; clearing it here means
        /// only changes made after this point count.
        /// </summary>
        public void PrepareEditingControlForEdit(bool selectAll) { _changed = false; }
    }

    /// <summary>A number cell's editor: text that must read as a number between MinValue and MaxValue, rounded to Precision places.</summary>
    public class DataGridViewDoubleEditingControl : DataGridViewTextBoxEditingControl
    {
        /// <summary>
        /// With no bounds set, the range is the whole double range, so any number that parses
        /// passes the range check.
        /// </summary>
        public double MinValue { get; set; } = double.MinValue;
        public double MaxValue { get; set; } = double.MaxValue;
        public int Precision { get; set; } = CommonUtility.PRECISION;

        /// <summary>
        /// Empty text is accepted as it stands. Text that does not parse as an invariant-culture
        /// float, or that falls outside MinValue..MaxValue, cancels validation and keeps focus
        /// here; otherwise the text is rewritten rounded to Precision places. Example with MinValue
        /// 0, MaxValue 10, Precision 2: "3.14159" becomes "3.14", "12" is refused, and "3,5" is
        /// refused because NumberStyles.Float does not allow a comma.
        /// </summary>
        protected override void OnValidating(System.ComponentModel.CancelEventArgs e)
        {
            base.OnValidating(e);
            double d;
            if (Text.Length == 0) return;
            if (!double.TryParse(Text, NumberStyles.Float, CultureInfo.InvariantCulture, out d) || d < MinValue || d > MaxValue) { e.Cancel = true; return; }
            Text = Math.Round(d, Precision).ToString(CultureInfo.InvariantCulture);
        }
    }
}

namespace Autodesk.Map.Metadata.Common.UI
{
    /// <summary>A cell editor of one input control whose text a standard's subclass turns into the element it stores (BuildCustomEditingValue).</summary>
    public abstract class DataGridViewCustomInputEditingControl : UserControl, IDataGridViewEditingControl
    {
        /// <summary>
        /// Same role as in the date editor: set by the input's TextChanged and cleared by
        /// PrepareEditingControlForEdit.
        /// </summary>
        bool _changed;

        /// <summary>
        /// The given control fills this user control and becomes Input. Each text change marks the
        /// edit as changed and marks the grid's current cell dirty, which is what makes the grid
        /// commit the edit.
        /// </summary>
        protected DataGridViewCustomInputEditingControl(Control input)
        {
            input.Dock = DockStyle.Fill;
            input.TextChanged += (s, e) =>
            {
                _changed = true;
                if (EditingControlDataGridView != null) EditingControlDataGridView.NotifyCurrentCellDirty(true);
            };
            Controls.Add(input);
            Input = input;
        }

        /// <summary>
        /// Set only in the constructor. The text box and combo box subclasses cast it back to their
        /// own type.
        /// </summary>
        protected Control Input { get; private set; }

        /// <summary>The text typed and the element built from it.</summary>
        public DataGridViewCustomEditingValue Value { get { return BuildCustomEditingValue(Input.Text); } }

        /// <summary>
        /// The default pairs the typed text with a null element. Subclasses override this to build
        /// the element from sValue. Value calls this method again on every read.
        /// </summary>
        protected virtual DataGridViewCustomEditingValue BuildCustomEditingValue(string sValue) { return new DataGridViewCustomEditingValue(sValue, null); }

        public DataGridView EditingControlDataGridView { get; set; }
        /// <summary>
        /// A value that is not a string is passed to the input as null.
        /// </summary>
        public object EditingControlFormattedValue { get { return Input.Text; } set { Input.Text = value as string; } }
        public int EditingControlRowIndex { get; set; }
        public bool EditingControlValueChanged { get { return _changed; } set { _changed = value; } }
        public Cursor EditingPanelCursor { get { return Cursors.IBeam; } }
        public bool RepositionEditingControlOnValueChange { get { return false; } }
        public void ApplyCellStyleToEditingControl(DataGridViewCellStyle style) { Input.Font = style.Font; }
        public bool EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey) { return !dataGridViewWantsInputKey; }
        /// <summary>
        /// Returns the input's text for every context.
        /// </summary>
        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context) { return Input.Text; }
        /// <summary>
        /// Initialising the text raises TextChanged; clearing the flag here means only later typing
        /// counts as a change.
        /// </summary>
        public void PrepareEditingControlForEdit(bool selectAll) { _changed = false; }
    }

    /// <summary>
    /// The text box has no border, so it blends into the cell it covers.
    /// </summary>
    public class DataGridViewCustomTextBoxEditingControl : DataGridViewCustomInputEditingControl
    {
        public DataGridViewCustomTextBoxEditingControl() : base(new TextBox { BorderStyle = BorderStyle.None }) { }
        public TextBox EditingTextBox { get { return (TextBox)Input; } }
    }

    public class DataGridViewCustomComboBoxEditingControl : DataGridViewCustomInputEditingControl
    {
        /// <summary>
        /// With DropDownList style, the user can only pick an item of the list; typing free text is
        /// not possible.
        /// </summary>
        public DataGridViewCustomComboBoxEditingControl() : base(new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }) { }
        public ComboBox EditingComboBox { get { return (ComboBox)Input; } }
    }
}
