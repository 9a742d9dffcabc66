/*
 * Edits the capture of one map place holder: X and Y of the world point, the rotation, the scale
 * denominator and a display model map. LoadValues fills the fields and locks what the status marks
 * as defined. Create parses every field, lists all errors at once, and only when none remain
 * writes the values into the capture and display model info objects that the caller reads through
 * the properties.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Renritor.Forms;
using Renritor.Forms.Events;
using Renritor.Plot.Data;
using Renritor.Plot.Web.DisplayModel;
using Renritor.Plot.Web.Properties;
using DialogResult = System.Windows.Forms.DialogResult;

namespace Renritor.Plot.Web.Components
{
    /// <summary>
    /// The capture of one map place holder of the template a new plot is made from (the create-plot form opens it):
    /// the world point the place holder shows, the world's rotation in it,
    /// the scale (typed, or chosen from the connection's scales) and the display model map it is drawn with. What the
    /// template already defines is shown and kept. On Create the values go into the capture info and display model
    /// info the form was given, which the create-plot form keeps for the place holder.
    /// </summary>
    public class PltCaptureMapSettingsForm : DocumentForm
    {
        private readonly IPlotConnection plotConnection;
        private readonly PlotCaptureInfo captureInfo;
        private readonly IPlotDisplayModelInfo displayModelInfo;
        /// <summary>
        /// Tells which values the template already fixes; those fields are shown read-only or
        /// disabled.
        /// </summary>
        private readonly PlotMapCaptureStatus status;
        // Draws the capture frame on the viewer's map; the viewer's digitizing that would hand it a frame is not here.
        private readonly PltCaptureMapHandler captureMapHandler;

        private TextBox xTextBox;
        private TextBox yTextBox;
        private TextBox rotationTextBox;
        private TextBox scaleTextBox;
        private Button selectScaleButton;
        private ListBox displayModelListBox;
        private Button helpButton;
        private Button cancelButton;
        private Button createButton;

        /// <summary>
        /// The display model info is a new object holding the map's ids, so Create writes the
        /// chosen display model into it, not into the map's own.
        /// </summary>
        public PltCaptureMapSettingsForm(IPlotMap plotMap, PltCaptureMapHandler captureMapHandler)
            : this(plotMap.Connection, new PlotCaptureInfo(plotMap), CopyOf(plotMap), new PlotMapCaptureStatus(plotMap), captureMapHandler)
        {
        }

        public PltCaptureMapSettingsForm(IPlotConnection plotConnection, PlotCaptureInfo captureInfo, IPlotDisplayModelInfo displayModelInfo,
            PlotMapCaptureStatus status, PltCaptureMapHandler captureMapHandler)
            : base(plotConnection.Document)
        {
            this.plotConnection = plotConnection;
            this.captureInfo = captureInfo;
            this.displayModelInfo = displayModelInfo;
            this.status = status;
            this.captureMapHandler = captureMapHandler;
            // The controls must exist before LoadValues writes into them.
            InitializeComponent();
            LoadValues();
        }

        public PlotCaptureInfo CaptureInfo
        {
            get { return captureInfo; }
        }

        public IPlotDisplayModelInfo DisplayModelInfo
        {
            get { return displayModelInfo; }
        }

        private static IPlotDisplayModelInfo CopyOf(IPlotMap plotMap)
        {
            IPlotDisplayModelInfo info = plotMap.Connection.CreatePlotDisplayModelInfoInstance();
            if (plotMap.DisplayModel != null)
            {
                info.DisplayModel = plotMap.DisplayModel.DisplayModel;
                info.DisplayModelMap = plotMap.DisplayModel.DisplayModelMap;
            }
            return info;
        }

        private void LoadValues()
        {
            PlotCaptureInsertionPoint capture = captureInfo.Capture;
            // Without a defined insertion point, X and Y start blank, and Create rejects them
            // until numbers are typed.
            xTextBox.Text = status.IsInsertionDefined ? capture.WorldX.ToString(CultureInfo.InvariantCulture) : string.Empty;
            yTextBox.Text = status.IsInsertionDefined ? capture.WorldY.ToString(CultureInfo.InvariantCulture) : string.Empty;
            // The rotation is always shown, in invariant culture so that the parse in Create reads
            // it back.
            rotationTextBox.Text = capture.WorldOrientation.ToString(CultureInfo.InvariantCulture);
            scaleTextBox.Text = captureInfo.MaxScale.IsDefined ? captureInfo.MaxScale.NormalizedDenominator.ToString(CultureInfo.InvariantCulture) : string.Empty;
            // Values the template defines are locked, so Create reads back the shown values for
            // them.
            xTextBox.ReadOnly = yTextBox.ReadOnly = status.IsInsertionDefined;
            rotationTextBox.ReadOnly = status.IsRotationDefined;
            scaleTextBox.ReadOnly = status.IsScaleDefined;
            selectScaleButton.Enabled = !status.IsScaleDefined;

            // The display model maps the site knows (display model id and map id as the key).
            DisplayModelSettings settings = new DisplayModelSettings(Application);
            foreach (KeyValuePair<KeyValuePair<string, string>, IDictionary<string, KeyValuePair<string, string>>> model in settings.DisplayModelMaps)
            {
                foreach (KeyValuePair<string, KeyValuePair<string, string>> map in model.Value)
                {
                    // The key joins the display model id and the map id with a comma, for example
                    // M1 and A giving M1,A; the tag keeps both ids apart for Create. The entry
                    // matching the info's current ids is preselected.
                    string key = model.Key.Key + "," + map.Key;
                    displayModelListBox.Items.Add(key, model.Key.Value + " / " + map.Value.Key, new KeyValuePair<string, string>(model.Key.Key, map.Key));
                    if (model.Key.Key == displayModelInfo.DisplayModel && map.Key == displayModelInfo.DisplayModelMap)
                        displayModelListBox.Items.SelectedKey = key;
                }
            }
            // A fixed display model can't be changed, though its preselected entry still goes back
            // through Create.
            displayModelListBox.Enabled = !status.IsDisplayModelDefined;
        }

        private static bool TryParse(string text, out double value)
        {
            // Invariant culture with NumberStyles.Float: 1.5 and 1e3 parse, 1,5 fails; null or
            // blank text fails, and NaN or infinity, which the parse accepts as text, is refused
            // too.
            return double.TryParse((text ?? string.Empty).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out value)
                && !double.IsNaN(value) && !double.IsInfinity(value);
        }

        private void SelectScaleButtonClicked(object sender, EventArgs e)
        {
            // The scale list is opened modeless; its choice comes back through the Confirmed
            // handler, not from Show.
            PltSelectScaleForm selectScaleForm = new PltSelectScaleForm(plotConnection);
            selectScaleForm.Confirmed += SelectScaleFormConfirmed;
            selectScaleForm.Show();
        }

        private void SelectScaleFormConfirmed(object sender, ConfirmedEventArgs e)
        {
            // Only an OK confirmation with a defined scale changes the scale box; otherwise the
            // typed value stays.
            if (e.Result == DialogResult.OK)
            {
                Scale scale = ((PltSelectScaleForm)sender).SelectedScale;
                if (scale.IsDefined)
                    scaleTextBox.Text = scale.NormalizedDenominator.ToString(CultureInfo.InvariantCulture);
                Refresh();
            }
        }

        /// <summary>Takes the values where they are all valid; else names each wrong one and stays open.</summary>
        private void CreateButtonClicked(object sender, EventArgs e)
        {
            // Every field is checked before any is written, so the message lists all errors and a
            // failed Create changes neither info object.
            StringBuilder errors = new StringBuilder();
            double x, y, rotation, denominator;
            if (!TryParse(xTextBox.Text, out x))
                errors.AppendLine(Resources.InvalidXCoordinateMessage);
            if (!TryParse(yTextBox.Text, out y))
                errors.AppendLine(Resources.InvalidYCoordinateMessage);
            if (!TryParse(rotationTextBox.Text, out rotation))
                errors.AppendLine(Resources.InvalidRotationMessage);
            // A number that parses is still refused where Scale doesn't count it as defined;
            // typing 500 stores a 1:500 scale below.
            if (!TryParse(scaleTextBox.Text, out denominator) || !new Scale(denominator).IsDefined)
                errors.AppendLine(Resources.InvalidScaleMessage);
            // A display model is required only where the template doesn't define one.
            if (!status.IsDisplayModelDefined && displayModelListBox.Items.SelectedTag == null)
                errors.AppendLine(Resources.NoDisplayModelInWeb);
            if (errors.Length > 0)
            {
                Application.MessageBox(string.Format(Resources.CorrectEorrorsMessageCaption, errors));
                return;
            }

            // The values go into the objects shared with the caller, who reads them through
            // CaptureInfo and DisplayModelInfo after an OK close.
            captureInfo.Capture.WorldX = x;
            captureInfo.Capture.WorldY = y;
            captureInfo.Capture.WorldOrientation = rotation;
            captureInfo.MaxScale = new Scale(denominator);
            // With no tagged selection, the display model info is left as it was.
            if (displayModelListBox.Items.SelectedTag is KeyValuePair<string, string>)
            {
                KeyValuePair<string, string> model = (KeyValuePair<string, string>)displayModelListBox.Items.SelectedTag;
                displayModelInfo.DisplayModel = model.Key;
                displayModelInfo.DisplayModelMap = model.Value;
            }
            Close(DialogResult.OK);
        }

        private void CancelButtonClicked(object sender, EventArgs e)
        {
            // Cancel writes nothing, so both info objects keep the values they were given.
            Close(DialogResult.Cancel);
        }

        private void HelpButtonClicked(object sender, EventArgs e)
        {
            Application.ShowHelp(Resources.help_CaptureMapSettingsForm);
        }

        /// <summary>
        /// The four fields are laid out 28 pixels apart, with the scale button beside the scale box
        /// and the buttons along the bottom.
        /// </summary>
        private void InitializeComponent()
        {
            Text = Resources.CaptureMapButtonText;
            Size = new System.Drawing.Size(360, 300);
            xTextBox = AddField("X", 8);
            yTextBox = AddField("Y", 36);
            rotationTextBox = AddField("Rotation", 64);
            scaleTextBox = AddField("Scale 1:", 92);
            selectScaleButton = AddButton("...", new System.Drawing.Point(290, 92), SelectScaleButtonClicked);
            selectScaleButton.Tag = Resources.SelectScaleFromListTooltip;
            Controls.Add(new Label { Text = "Display model", Location = new System.Drawing.Point(8, 124), Size = new System.Drawing.Size(100, 20) });
            displayModelListBox = new ListBox { Location = new System.Drawing.Point(112, 124), Size = new System.Drawing.Size(230, 100) };
            Controls.Add(displayModelListBox);
            helpButton = AddButton(Resources.HelpButtonText, new System.Drawing.Point(8, 240), HelpButtonClicked);
            cancelButton = AddButton(Resources.CloseButtonText, new System.Drawing.Point(180, 240), CancelButtonClicked);
            createButton = AddButton(Resources.CaptureMapButtonText, new System.Drawing.Point(264, 240), CreateButtonClicked);
            ContainerName = "captureMapSettings";
        }

        /// <summary>
        /// Each field is a caption at x 8 and a text box at x 112 on the same row.
        /// </summary>
        private TextBox AddField(string caption, int top)
        {
            Controls.Add(new Label { Text = caption, Location = new System.Drawing.Point(8, top), Size = new System.Drawing.Size(100, 20) });
            TextBox textBox = new TextBox { Location = new System.Drawing.Point(112, top), Size = new System.Drawing.Size(170, 20) };
            Controls.Add(textBox);
            return textBox;
        }

        private Button AddButton(string text, System.Drawing.Point location, EventHandler click)
        {
            Button button = new Button { Text = text, Location = location, Size = new System.Drawing.Size(76, 23) };
            button.Click += click;
            Controls.Add(button);
            return button;
        }
    }
}
