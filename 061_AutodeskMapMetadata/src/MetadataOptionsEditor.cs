// Autodesk.Map.Metadata (061): the metadata options dialog the service creates (CreateMetadataOptionsEditor), written
// from its callers in 061 and 058: the current standard, automatic update and generation, the coordinate precisions.
using System;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata
{
    /// <summary>
    /// Reads the service's MetadataConfiguration into the controls when built. Clicking OK runs
    /// Apply, which copies them back and saves.
    /// </summary>
    public class MetadataOptionsEditor : Form
    {
        readonly MetadataService _service;
        /// <summary>
        /// DropDownList lets the user pick only listed profile names, so SelectedItem is one of
        /// those names or null.
        /// </summary>
        readonly ComboBox _standard = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
        readonly CheckBox _autoUpdate = new CheckBox { Text = "AutoUpdate", Dock = DockStyle.Top };
        readonly CheckBox _autoGenerate = new CheckBox { Text = "AutoGenerate", Dock = DockStyle.Top };
        /// <summary>
        /// Minimum stays at its default of 0, so a precision can range from 0 to 15.
        /// </summary>
        readonly NumericUpDown _latitude = new NumericUpDown { Maximum = 15, Dock = DockStyle.Top };
        readonly NumericUpDown _longitude = new NumericUpDown { Maximum = 15, Dock = DockStyle.Top };

        public MetadataOptionsEditor(MetadataService service)
        {
            _service = service;
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            AcceptButton = ok;
            CancelButton = cancel;
            // Return in the open list takes the entry (Mono's list leaves it to OK).
            _standard.PreviewKeyDown += (s, e) => e.IsInputKey |= e.KeyCode == Keys.Return && _standard.DroppedDown;
            // Docking lays out controls from the end of this collection. The combo box therefore
            // ends up topmost and longitude lowest among the Top controls, and cancel takes the
            // bottom edge below OK.
            Controls.AddRange(new Control[] { _longitude, _latitude, _autoGenerate, _autoUpdate, _standard, ok, cancel });
            MetadataConfiguration config = service.MetadataConfiguration;
            // Every profile of every standard goes into one flat list by name, so a name used in
            // two standards is listed twice.
            foreach (MetadataStandard standard in config.MetadataStandard)
                foreach (MetadataProfile profile in standard.MetadataProfile)
                    _standard.Items.Add(profile.Name);
            // A name that is not in the list leaves nothing selected, and Apply then keeps the
            // current standard.
            _standard.SelectedItem = service.Standard;
            _autoUpdate.Checked = config.AutoUpdate;
            _autoGenerate.Checked = config.AutoGenerate;
            // Setting Value outside 0 to 15 would throw ArgumentOutOfRangeException. A stored 20
            // shows as 15 and a stored -3 as 0, and OK writes the clamped value back.
            _latitude.Value = Math.Max(0, Math.Min(15, config.LatitudePrecision));
            _longitude.Value = Math.Max(0, Math.Min(15, config.LongitudePrecision));
            // Apply runs only from OK, so Cancel leaves the configuration untouched.
            ok.Click += (s, e) => Apply();
        }

        public XmlService XmlService { get; set; }

        /// <summary>Takes the chosen options into the configuration, saves it and makes the chosen standard current.</summary>
        public void Apply()
        {
            MetadataConfiguration config = _service.MetadataConfiguration;
            config.AutoUpdate = _autoUpdate.Checked;
            config.AutoGenerate = _autoGenerate.Checked;
            config.LatitudePrecision = (int)_latitude.Value;
            config.LongitudePrecision = (int)_longitude.Value;
            // Only a selected profile replaces the standard, and the configuration and the service
            // get the same name.
            if (_standard.SelectedItem != null)
            {
                config.CurrentStandard = (string)_standard.SelectedItem;
                _service.Standard = config.CurrentStandard;
            }
            _service.SaveConfiguration();
        }
    }
}
