/*
 * Fills a list with the connection's scale definitions whose scale has a valid numerator and
 * denominator and keeps the selected one's scale for callers to read through SelectedScale. The
 * Select button stays disabled until a definition is selected, either on load or by the user.
 */
using System;
using System.Windows.Forms;
using Renritor.Forms.Events;
using Renritor.Plot.Data;
using Renritor.Forms;

namespace Renritor.Plot.Web.Components
{
	public partial class PltSelectScaleForm : DocumentForm
	{
		private Scale selectedScale;
		private IPlotConnection plotConnection;
		
		public PltSelectScaleForm(IPlotConnection plotConnection) : base(plotConnection.Document)
		{
			this.plotConnection = plotConnection;
			
			InitializeComponent();
			
			LoadScales();
		}
		
		public Scale SelectedScale {
			get { return selectedScale; }
		}

		private void LoadScales() {
			foreach (IPlotScaleDef definition in plotConnection.ScaleDefinitions) {
				Scale tmpScale = definition.Scale;
				if(tmpScale.IsDenominatorValid && tmpScale.IsNumeratorValid)
				{
                    scaleListBox.Items.Add(definition.Identifier, definition.Identifier, definition);
				}
			}
            {
                // If the list box already has a selection after loading, Select is enabled at once
                // without a selection change.
                IPlotScaleDef definition = scaleListBox.Items.SelectedTag as IPlotScaleDef;
                if (definition != null)
				{
					selectButton.Enabled = true;
					selectedScale = definition.Scale;
				}
            }
		}

		private void CancelButtonClicked(object sender, EventArgs e) {
			Close(DialogResult.Cancel);
		}

		private void SelectButtonClicked(object sender, EventArgs e) {
			Close(DialogResult.OK);
		}

		private void ScaleListBoxSelectionChanged(object sender, ListEventArgs e) {
			IPlotScaleDef definition = scaleListBox.Items.SelectedTag as IPlotScaleDef;
			// The tag is null when nothing is selected, which leaves the previous scale and button
			// state unchanged.
			if (definition != null) {
				selectedScale = definition.Scale;
				selectButton.Enabled = true;
			}
		}
	}
}
