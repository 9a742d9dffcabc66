/*
 * Builds the schema editor's Windows Forms panels and helpers. EditProperty edits one schema
 * property, OracleConnect gathers Oracle login fields, ImportSchemasWarningForm shows import
 * warnings, and DateTimeListEditorForm edits a date-time list through cells that use
 * DataPropertyDateEditingControl. In both BaseControl panels the constructor builds the controls
 * first, then loads values and calls SetLogicalOrPhysicalChanged; OK calls the inherited Commit
 * and Cancel calls Cancel. EditProperty keeps the attribute set it shows in _attributes and swaps
 * it when the type changes. It also copies a data attribute set's type into the static dataType
 * field, which every instance shares.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// The property panel (new or edit): name, description, property type and the type's attributes
    /// in a property grid (the attribute collection of PropertyAttributesCollectionFactory). Apply
    /// hands name, description, type, the system flag, (for data properties the read-only flag,) the
    /// attributes and the physical settings to the commit handler, the form Property.Update reads.
    /// </summary>
    public class EditProperty : BaseControl
    {
        /// <summary>The data type of the data property being edited (the constraint converter reads it).</summary>
        public static DataType dataType = DataType.DataType_String;

        private Property _property;
        private bool _isCreating;
        /// <summary>
        /// Holds either the property's own attribute collection or a new one created for a changed
        /// type. DoCommit hands over whichever one this field holds.
        /// </summary>
        private PropertyAttributesCollection _attributes;
        private TextBox EditName;
        private TextBox EditDescription;
        private ComboBox ComboType;
        private PropertyGrid propertyGridAttributes;
        private Button buttonOK;
        private Button buttonCancel;

        /// <summary>
        /// InitializeComponent has to run before InitializeDataValue, which writes into the
        /// controls it creates. Loading the text and the combo raises handlers that call
        /// SetLogicalOrPhysicalChanged(true, ...). The final call runs after them with isCreating.
        /// </summary>
        public EditProperty(SchemaEditorForm mainForm, Property property, Action.RollbackHandler rollback, Action.CommitHandler commit, bool isCreating)
            : base(mainForm, property, property, rollback, commit)
        {
            _property = property;
            _isCreating = isCreating;
            InitializeComponent();
            InitializeDataValue();
            SetLogicalOrPhysicalChanged(isCreating, IsPhysicalMappingChanged);
        }

        public override Button AcceptButton { get { return buttonOK; } }
        public override Button CancelButton { get { return buttonCancel; } }

        /// <summary>The panel kept for reuse shows the other panel's property.</summary>
        public override void Clone(BaseControl control)
        {
            _property = ((EditProperty)control)._property;
            _isCreating = ((EditProperty)control)._isCreating;
            base.Clone(control);
        }

        private void InitializeComponent()
        {
            Label labelName = new Label { Text = LocalizedStrings.GetString("EditProperty.Name"), Location = new Point(8, 11), AutoSize = true };
            Label labelDescription = new Label { Text = LocalizedStrings.GetString("EditProperty.Description"), Location = new Point(8, 39), AutoSize = true };
            Label labelType = new Label { Text = LocalizedStrings.GetString("EditProperty.Type"), Location = new Point(8, 67), AutoSize = true };
            EditName = new TextBox { Name = "EditName", Location = new Point(110, 8), Width = 240 };
            EditDescription = new TextBox { Name = "EditDescription", Location = new Point(110, 36), Width = 240 };
            ComboType = new ComboBox { Name = "ComboType", Location = new Point(110, 64), Width = 240, DropDownStyle = ComboBoxStyle.DropDownList };
            propertyGridAttributes = new PropertyGrid { Name = "propertyGridAttributes", Location = new Point(8, 94), Size = new Size(342, 260), ToolbarVisible = false };
            buttonOK = new Button { Name = "buttonOK", Text = LocalizedStrings.GetString("EditProperty.Apply"), Location = new Point(194, 362) };
            buttonCancel = new Button { Name = "buttonCancel", Text = LocalizedStrings.GetString("EditProperty.Cancel"), Location = new Point(275, 362) };
            EditName.TextChanged += (s, e) => SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
            EditDescription.TextChanged += (s, e) => SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
            ComboType.SelectedIndexChanged += ComboType_SelectedIndexChanged;
            propertyGridAttributes.PropertyValueChanged += (s, e) =>
            {
                // The attribute set shows its rows by the values (a List constraint its value list).
                propertyGridAttributes.Refresh();
                SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
            };
            buttonOK.Click += (s, e) => Commit();
            buttonCancel.Click += (s, e) => Cancel();
            Controls.AddRange(new Control[] { labelName, labelDescription, labelType, EditName, EditDescription, ComboType, propertyGridAttributes, buttonOK, buttonCancel });
            Size = new Size(360, 395);
        }

        /// <summary>Shows the property; a property already in the data store keeps its name and type.</summary>
        protected override void InitializeDataValue()
        {
            EditName.Text = _property.Name;
            EditDescription.Text = _property.Description;
            ComboType.DisplayMember = "name";
            ComboType.ValueMember = "value";
            // DisplayMember and ValueMember are set before DataSource so the binding picks them
            // up. The "value" column must hold ints that match PropertyType's numeric values for
            // the next line to find a row. Binding can raise SelectedIndexChanged before
            // _attributes is set, and the null check in ComboType_SelectedIndexChanged ignores
            // that call.
            ComboType.DataSource = SchemaEditorForm.ProviderCapabilities.PropertyTypeTable;
            ComboType.SelectedValue = (int)_property.Type;
            // The property's own collection is reused when it has one; otherwise the factory
            // builds one for the current type.
            _attributes = _property.Properties ?? PropertyAttributesCollectionFactory.CreateAttributesCollection(_property.Type, _property);
            // Because the field is static, the panel that loaded last sets the data type for all
            // readers.
            if (_attributes is DataPropertyAttributesCollection data)
                dataType = data.DataType;
            propertyGridAttributes.SelectedObject = _attributes;
            bool isModifiable = SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification;
            // The name can be edited while creating, or for a property not yet created in the data
            // store when the provider supports schema modification. An already created property
            // always has its name locked.
            EditName.Enabled = _isCreating || (!_property.IsCreated && isModifiable);
            // The type can be changed only while creating.
            ComboType.Enabled = _isCreating;
        }

        private PropertyType SelectedType
        {
            // SelectedValue is null before binding or when no row matches, and then the property's
            // own type is used. Convert.ToInt32 accepts any numeric boxed value.
            get { return ComboType.SelectedValue == null ? _property.Type : (PropertyType)Convert.ToInt32(ComboType.SelectedValue); }
        }

        /// <summary>A new type shows a new attribute set of that type.</summary>
        private void ComboType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // && binds tighter than ||, so the method returns when no set is loaded yet, or when
            // the property's own type is selected and its own collection is shown. Switching from
            // type A to B and back to A builds a new set for A, because _attributes is then no
            // longer _property.Properties.
            if (_attributes == null || SelectedType == _property.Type && _attributes == _property.Properties)
                return;
            _attributes = PropertyAttributesCollectionFactory.CreateAttributesCollection(SelectedType, _property);
            propertyGridAttributes.SelectedObject = _attributes;
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        protected override bool CheckValidated()
        {
            // Only the name is checked; the type and the attributes are not validated here.
            NameValidatingError nameError = _property.ValidateName(EditName.Text);
            if (nameError != NameValidatingError.ErrNone)
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("EditProperty.InvalidName"));
                EditName.Focus();
                return false;
            }
            return true;
        }

        protected override bool DoCommit()
        {
            PropertyType type = SelectedType;
            // A property without physical settings gets the current provider's defaults.
            PropertyPhysicalSettings physical = _property.PropertyPhysicalSettings ?? PropertyPhysicalSettings.GetDefaultPropertyPhysicalSettings();
            // Data properties also pass the ReadOnly flag. The cast throws InvalidCastException if
            // the set shown for that type is not a DataPropertyAttributesCollection.
            if (type == PropertyType.PropertyType_DataProperty)
                return CommitHandle(EditName.Text, EditDescription.Text, type, _property.SystemGenerated,
                    ((DataPropertyAttributesCollection)_attributes).ReadOnly, _attributes, physical);
            return CommitHandle(EditName.Text, EditDescription.Text, type, _property.SystemGenerated, _attributes, physical);
        }
    }

    /// <summary>
    /// The Oracle connection panel: service, data store, connection name, user name and password, handed
    /// to the commit handler in the order ConnectVisitor.VisitRDBMSProvider reads them.
    /// </summary>
    public class OracleConnect : BaseControl
    {
        private readonly TextBox[] boxes = new TextBox[5];
        private readonly Button buttonOK, buttonCancel;

        public OracleConnect(SchemaEditorForm mainForm, Item provider, Action.RollbackHandler rollback, Action.CommitHandler commit, bool isChanged)
            : base(mainForm, provider, provider, rollback, commit)
        {
            // The order of the keys fixes the row order and the argument order in DoCommit. Each
            // box is named after its key's suffix, so "OracleConnect.UserName" gives "UserName".
            string[] keys = { "OracleConnect.Service", "OracleConnect.DataStore", "OracleConnect.ConnectionName", "OracleConnect.UserName", "OracleConnect.Password" };
            for (int i = 0; i < boxes.Length; i++)
            {
                // Rows are 28 pixels apart, so the third label (i = 2) sits at y 67.
                Controls.Add(new Label { Text = LocalizedStrings.GetString(keys[i]), Location = new Point(8, 11 + 28 * i), AutoSize = true });
                // Only the fifth box (index 4, Password) masks its input.
                boxes[i] = new TextBox { Name = keys[i].Substring("OracleConnect.".Length), Location = new Point(130, 8 + 28 * i), Width = 200, UseSystemPasswordChar = i == 4 };
                Controls.Add(boxes[i]);
            }
            buttonOK = new Button { Name = "buttonOK", Text = LocalizedStrings.GetString("OracleConnect.Connect"), Location = new Point(174, 150) };
            buttonCancel = new Button { Name = "buttonCancel", Text = LocalizedStrings.GetString("OracleConnect.Cancel"), Location = new Point(255, 150) };
            buttonOK.Click += (s, e) => Commit();
            buttonCancel.Click += (s, e) => Cancel();
            Controls.Add(buttonOK);
            Controls.Add(buttonCancel);
            SetLogicalOrPhysicalChanged(isChanged, IsPhysicalMappingChanged);
        }

        public override Button AcceptButton { get { return buttonOK; } }
        public override Button CancelButton { get { return buttonCancel; } }

        protected override bool DoCommit()
        {
            // Passes service, data store, connection name, user name and password, in that order.
            return CommitHandle(boxes[0].Text, boxes[1].Text, boxes[2].Text, boxes[3].Text, boxes[4].Text);
        }
    }

    /// <summary>Lists the warnings of a schema import.</summary>
    public class ImportSchemasWarningForm : Form
    {
        public ImportSchemasWarningForm(System.Collections.Generic.List<string> messages)
        {
            Text = LocalizedStrings.GetString("ImportSchemasWarningForm.Title");
            ClientSize = new Size(420, 260);
            TextBox list = new TextBox { Name = "textBoxMessages", Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, Location = new Point(8, 8), Size = new Size(404, 210) };
            list.Lines = messages.ToArray();
            // With DialogResult set, clicking OK closes the form when it is shown modally.
            Button ok = new Button { Name = "buttonOK", Text = LocalizedStrings.GetString("ImportSchemasWarningForm.OK"), DialogResult = DialogResult.OK, Location = new Point(337, 226) };
            Controls.Add(list);
            Controls.Add(ok);
            AcceptButton = ok;
        }
    }

    /// <summary>Edits a date-time value list: one date cell (DataPropertyDateGridCell) a row.</summary>
    public class DateTimeListEditorForm : Form
    {
        private readonly DataGridView grid;

        public DateTimeListEditorForm()
        {
            Text = LocalizedStrings.GetString("DateTimeListEditorForm.Title");
            ClientSize = new Size(300, 260);
            grid = new DataGridView { Name = "dataGridViewValues", Location = new Point(8, 8), Size = new Size(284, 210), AllowUserToAddRows = true };
            // The column uses DataPropertyDateGridCell as its template, so every row, including
            // the new one, edits through that cell.
            grid.Columns.Add(new DataGridViewColumn(new DataPropertyDateGridCell()) { HeaderText = LocalizedStrings.GetString("DateTimeListEditorForm.Value"), AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill });
            Button ok = new Button { Name = "buttonOK", Text = LocalizedStrings.GetString("DateTimeListEditorForm.OK"), DialogResult = DialogResult.OK, Location = new Point(136, 226) };
            Button cancel = new Button { Name = "buttonCancel", Text = LocalizedStrings.GetString("DateTimeListEditorForm.Cancel"), DialogResult = DialogResult.Cancel, Location = new Point(217, 226) };
            Controls.AddRange(new Control[] { grid, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>The values as text, one a row; empty rows are left out.</summary>
        public System.Collections.Generic.List<string> ValueList
        {
            get
            {
                var values = new System.Collections.Generic.List<string>();
                // The placeholder new row is skipped, and so are empty and null cells. Rows "a",
                // "" and the new row yield a single value, "a".
                foreach (DataGridViewRow row in grid.Rows)
                    if (!row.IsNewRow && row.Cells[0].Value != null && row.Cells[0].Value.ToString().Length > 0)
                        values.Add(row.Cells[0].Value.ToString());
                return values;
            }
            set
            {
                // The setter replaces every existing row, adding one row for each string.
                grid.Rows.Clear();
                foreach (string v in value)
                    grid.Rows.Add(v);
            }
        }
    }

    /// <summary>The date picker a date cell edits with.</summary>
    public class DataPropertyDateEditingControl : DateTimePicker, IDataGridViewEditingControl
    {
        private bool valueChanged;

        public DataPropertyDateEditingControl()
        {
            Format = DateTimePickerFormat.Custom;
            // The pattern comes from the current culture, so it shows the date and the time
            // together. For en-US that gives "M/d/yyyy h:mm:ss tt".
            CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + " " +
                           System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern;
        }

        public object EditingControlFormattedValue
        {
            // The grid receives Value.ToString(), which uses the culture's default format, not
            // CustomFormat.
            get { return Value.ToString(); }
            // A value that is not a string, or that fails to parse, leaves Value unchanged.
            set { DateTime d; if (value is string s && DateTime.TryParse(s, out d)) Value = d; }
        }

        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context) { return EditingControlFormattedValue; }

        public void ApplyCellStyleToEditingControl(DataGridViewCellStyle style)
        {
            Font = style.Font;
            CalendarForeColor = style.ForeColor;
            CalendarMonthBackground = style.BackColor;
        }

        public int EditingControlRowIndex { get; set; }
        public DataGridView EditingControlDataGridView { get; set; }
        public bool EditingControlValueChanged { get { return valueChanged; } set { valueChanged = value; } }
        public Cursor EditingPanelCursor { get { return base.Cursor; } }
        public bool RepositionEditingControlOnValueChange { get { return false; } }
        public void PrepareEditingControlForEdit(bool selectAll) { }

        public bool EditingControlWantsInputKey(Keys key, bool dataGridViewWantsInputKey)
        {
            // Masking with KeyCode drops the modifiers, so Shift+Left is treated as Left.
            switch (key & Keys.KeyCode)
            {
                // The arrow, Home, End and paging keys stay with the picker so it can move between
                // and change the date parts. Other keys go to the grid whenever the grid wants
                // them.
                case Keys.Left: case Keys.Up: case Keys.Down: case Keys.Right:
                case Keys.Home: case Keys.End: case Keys.PageDown: case Keys.PageUp:
                    return true;
                default:
                    return !dataGridViewWantsInputKey;
            }
        }

        protected override void OnValueChanged(EventArgs eventargs)
        {
            valueChanged = true;
            // Marking the cell dirty tells the grid the value changed. ?. skips this while the
            // picker is not yet attached to a grid.
            EditingControlDataGridView?.NotifyCurrentCellDirty(true);
            base.OnValueChanged(eventargs);
        }
    }
}
