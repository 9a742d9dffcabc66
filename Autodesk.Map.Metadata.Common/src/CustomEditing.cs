// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (the grid's custom editing controls: a value
// shown as text and kept as an XML element, edited in a dialog that a button of the cell opens), for their
// callers in 062, 063 and 123.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Map.Metadata.Common.UI
{
    /// <summary>A custom cell's value: the text shown and the element (or other object) edited.</summary>
    public class DataGridViewCustomEditingValue
    {
        public DataGridViewCustomEditingValue() { }
        public DataGridViewCustomEditingValue(string displayValue, object editValue) { DisplayValue = displayValue; EditValue = editValue; }
        public string DisplayValue { get; set; }
        public object EditValue { get; set; }
        public override string ToString() { return DisplayValue; }
    }

    /// <summary>The dialog behind a custom cell: StartEdit opens it on the value; ReturnValue holds the result.</summary>
    public interface IDataGridViewCustomEditingHandler
    {
        bool ValueChanged { get; }
        DataGridViewCustomEditingValue ReturnValue { get; }
        event EventHandler EditEnd;
        event EventHandler EditStart;
        void StartEdit(DataGridViewCustomEditingControl editingControl, DataGridViewCustomEditingValue editValue, int ndx);
    }

    /// <summary>The "omit" button of a custom cell: clears the value.</summary>
    public class OmitMenuStripItem : MenuStripItem
    {
        public OmitMenuStripItem(Control owner) : base(owner) { }
    }

    /// <summary>
    /// Editing control of a custom cell: shows the value's text and its buttons; clicking a button (or Enter, the
    /// default button) hands the value to the handler, and the handler's changed result becomes the cell's value.
    /// </summary>
    public class DataGridViewCustomEditingControl : Control, IDataGridViewEditingControl
    {
        DataGridViewCustomEditingValue _value;
        bool _valueChanged;

        public DataGridViewCustomEditingControl() { CustomButtons = new List<IMenuStripItem>(); DefaultButton = -1; }

        public List<IMenuStripItem> CustomButtons { get; private set; }
        public int DefaultButton { get; set; }
        public IDataGridViewCustomEditingHandler Handler { get; set; }

        public DataGridViewCustomEditingValue Value
        {
            get { return _value; }
            set { _value = value; Text = value == null ? string.Empty : value.DisplayValue; Invalidate(); }
        }

        /// <summary>Opens the handler on the value (button ndx, the default button's index for the text); a changed result becomes the value and is sent to the grid.</summary>
        public void PerformEdit(int ndx)
        {
            if (Handler == null) return;
            if (ndx >= 0 && ndx < CustomButtons.Count && CustomButtons[ndx] is OmitMenuStripItem)
            {
                Value = new DataGridViewCustomEditingValue(string.Empty, null);
                NotifyChanged();
                return;
            }
            // A handler that ends later (an entry picked in its popup, or a dialog opened from there) hands its result on EditEnd.
            Handler.EditEnd -= OnHandlerEditEnd;
            Handler.EditEnd += OnHandlerEditEnd;
            Handler.StartEdit(this, _value ?? new DataGridViewCustomEditingValue(string.Empty, null), ndx < 0 ? DefaultButton : ndx);
            OnHandlerEditEnd(Handler, EventArgs.Empty);
        }

        void OnHandlerEditEnd(object sender, EventArgs e)
        {
            IDataGridViewCustomEditingHandler handler = Handler;
            if (!handler.ValueChanged) return;
            // The grid may have left the edit while the handler's popup had the focus (Mono ends it on Leave): it is begun
            // again on the cell for the result.
            DataGridView grid = EditingControlDataGridView;
            bool again = grid != null && grid.EditingControl != this && grid.CurrentCellAddress.Y == EditingControlRowIndex && grid.BeginEdit(false);
            DataGridViewCustomEditingControl target = again ? (DataGridViewCustomEditingControl)grid.EditingControl : this;
            target.Value = handler.ReturnValue;
            target.NotifyChanged();
            if (again) grid.EndEdit();
        }

        void NotifyChanged()
        {
            _valueChanged = true;
            if (EditingControlDataGridView != null) EditingControlDataGridView.NotifyCurrentCellDirty(true);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            for (int i = 0; i < CustomButtons.Count; i++)
                if (CustomButtons[i].Bounds.Contains(e.Location)) { PerformEdit(i); return; }
            PerformEdit(-1); // the value's text: the handler's edit at the default button's index
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            for (int i = 0; i < CustomButtons.Count; i++)
            {
                CustomButtons[i].Bounds = new Rectangle(Width - (CustomButtons.Count - i) * 18, (Height - 16) / 2, 16, 16);
                CustomButtons[i].DrawGlyph(e.Graphics);
            }
        }

        #region IDataGridViewEditingControl
        public DataGridView EditingControlDataGridView { get; set; }
        public object EditingControlFormattedValue { get { return Text; } set { Text = value as string; } }
        public int EditingControlRowIndex { get; set; }
        public bool EditingControlValueChanged { get { return _valueChanged; } set { _valueChanged = value; } }
        public Cursor EditingPanelCursor { get { return Cursors.Default; } }
        public bool RepositionEditingControlOnValueChange { get { return false; } }
        public void ApplyCellStyleToEditingControl(DataGridViewCellStyle style) { Font = style.Font; BackColor = style.BackColor; ForeColor = style.ForeColor; }
        public bool EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey) { return (keyData & Keys.KeyCode) == Keys.Enter || !dataGridViewWantsInputKey; }
        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context) { return Text; }
        public void PrepareEditingControlForEdit(bool selectAll) { _valueChanged = false; }
        #endregion

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Enter && DefaultButton >= 0) { PerformEdit(DefaultButton); e.Handled = true; }
        }
    }
}
