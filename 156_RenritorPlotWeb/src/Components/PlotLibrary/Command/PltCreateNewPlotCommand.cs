/*
 * Opens the create-plot dialog, preset from the selected tree node, and after the user confirms
 * instantiates the chosen template as a new plot. The dialog is shown without blocking, so
 * ExecuteCommand suppresses the base class's executed event. The Confirmed handler raises that
 * event itself after rebuilding the library tree.
 */
using System.Windows.Forms;
using Renritor.Forms.Base;
using Renritor.Forms.Events;
using Renritor.Plot.Data;
using Renritor.Plot.Web.Components.PlotLibrary.Widgets;

namespace Renritor.Plot.Web.Components.PlotLibrary.Command
{
	public class PltCreateNewPlotCommand : PltCommand
	{
		public PltCreateNewPlotCommand(PltPlotLibrary library, string resourceKey, string resourceText)
			: base(library, resourceKey, resourceText)
		{
		}

		protected override void ExecuteCommand()
		{
			suspendExecutedEvent = true;
			PltCreateNewPlotForm newPlotDialog = new PltCreateNewPlotForm(library.Connection);
			newPlotDialog.Confirmed += CreateNewPlotFormConfirmed;
			Forms.TreeNode selectedNode = library.PlotTree.SelectedNode;
			// No selection, or an untagged node, starts at the library root with no template
			// chosen.
			if (selectedNode == null || !(selectedNode.Tag is PltTreeNodeTag))
			{
				newPlotDialog.LibraryLocation = library.Connection.Library.Root;
			}
			else
			{
				// A plot group becomes the location. A plot gives its parent group and, if set,
				// its template. A template group gives the root, and a template gives the root
				// with that template preselected.
				PltTreeNodeTag tag = selectedNode.Tag as PltTreeNodeTag;
				// An untagged node is handled like no selection above, so a tag is present here.
				if (tag.NodeItem is IPlotGroup)
				{
					newPlotDialog.LibraryLocation = tag.NodeItem as IPlotLibraryGroup;
				}
				else if (tag.NodeItem is IPlot)
				{
					IPlot plot = tag.NodeItem as IPlot;
					newPlotDialog.LibraryLocation = plot.Parent as IPlotLibraryGroup;
					if (plot.PlotTemplate != null) // set starting point
					{
						newPlotDialog.SelectedTemplate = plot.PlotTemplate;
					}
				}
				else if (tag.NodeItem is IPlotTemplateGroup)
				{
					newPlotDialog.LibraryLocation = library.Connection.Library.Root;
				}
				else if (tag.NodeItem is IPlotTemplate)
				{
					newPlotDialog.SelectedTemplate = tag.NodeItem as IPlotTemplate;
					newPlotDialog.LibraryLocation = library.Connection.Library.Root;
				}
			}
			newPlotDialog.Show();
		}

		private void CreateNewPlotFormConfirmed(object sender, ConfirmedEventArgs e)
		{
			// Any result other than OK leaves the library unchanged and raises no executed event.
			if (e.Result == DialogResult.OK)
			{
				bool capturesReset = false;
				PltCreateNewPlotForm form = sender as PltCreateNewPlotForm;
				IPlot newPlot = form.SelectedTemplate.Instantiate(form.PlotName, form.LibraryLocation as IPlotGroup);
				
				//the number of maps should be per definition the same as in the template
				System.Collections.Generic.IEnumerator<IPlotMap> newMapEnumerator = newPlot.Maps.GetEnumerator();
				System.Collections.Generic.IEnumerator<IPlotMap> oldMapEnumerator = form.SelectedTemplate.Maps.GetEnumerator();
				// New maps and template maps are paired in enumeration order, and the loop stops
				// at the shorter list. Each pair takes the capture and display model the dialog
				// holds for the template map. Example: a two-map template gives two resets, with
				// the first new map getting the first template map's settings.
				while (newMapEnumerator.MoveNext() && oldMapEnumerator.MoveNext())
				{
					long newMapIndex = newMapEnumerator.Current.DrawIndex;
					IPlotMap newMap = newPlot.GetMap(newMapIndex);
					IPlotMap oldMap = oldMapEnumerator.Current;
					PlotCaptureInfo captureInfo = form.PlotMaps[oldMap];
					IPlotDisplayModelInfo modelInfo = form.PlotMapDisplayModels[oldMap];

					PlotCaptureInsertionPoint insertionPoint = captureInfo.NormalizedCapture;
					Renritor.Graphic.Point worldInsertion = insertionPoint.WorldInsertion;
					Renritor.Data.TBConnection connection = newMap.Connection.Connection;
					// The capture's orientation is converted from its own unit into the angle unit
					// of the new map's connection before ResetCapture applies it with the maximum
					// scale.
					double orientation = Renritor.Data.UnitSupport.Conversion.FromUnitToUnit(insertionPoint.WorldOrientation,
						insertionPoint.OrientationUnit, connection.GetUnit(Renritor.Data.UnitSupport.MeasuringUnitType.Angle));
					newMap.ResetCapture(worldInsertion, orientation, captureInfo.MaxScale);
					newMap.DisplayModel = modelInfo;
					capturesReset = true;
				}

				// The plot is refreshed only if at least one map was reset; a template with no
				// maps skips it.
				if (capturesReset)
				{
					newPlot.Refresh();
				}

				if (form.PreviewType != PreviewType.None)
				{
					PltPreviewPlotForm preview = new PltPreviewPlotForm(library, newPlot, form.PreviewType);
					preview.Show();
				}
				// The tree is reloaded before the executed event that Execute skipped is raised
				// here.
				library.InitializePlotLibrary();
				library.IPltCommandExecuted(this);
			}
		}
	}
}
