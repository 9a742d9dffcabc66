using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.Roadway;
using Microsoft.Win32;
using ObreRel.Core.Geo;
using ObreRel.Data.Vesper;

namespace ObreRel.Civil3D.Export
{
	/// <summary>
	/// Summary description for ExportForm.
	/// </summary>
	public class ExportForm : Form
	{
		private IContainer components;
		private ImageList ilSelector;
		private Button btnHelp;
		private Button btnCancel;
		private Button btnExport;
		private StatusStrip statusStrip;
		private ToolStripStatusLabel statusLabel;
		private ToolStripProgressBar progressBar;
		private Panel pnlMain;
		private ProspectorTreeView tvSelector;
		private ListView lvEvents;
		private ColumnHeader chEventInfo;
		private ColumnHeader chEventData;
		private ImageList ilEvents;
		private ImageList ilCheckStates;
		private GroupBox gbCodeOptions;
		private TextBox tbTopCorridorCode;
		private GroupBox gbSurfaceMaterialOptions;
		private Button btnSurfaceMaterialsEdit;
		private ListView lvSurfaceMaterialMasks;
		private ColumnHeader chSurfaceMaterialMask;
		private ColumnHeader chSurfaceMaterialID;
		private ColumnHeader chSurfaceMaterialType;
		private Button btnSurfaceMaterialsLoad;
		private Label lblLayerSurfaceMaterialMaskFile;
		/// <summary>
		/// Indexes into ilSelector, following the key order set in InitializeComponent (0 drawing,
		/// 1 surface, 2 corridor, 3 out-of-date corridor, 4 site, 5 point group); reordering that
		/// image list means changing these values too.
		/// </summary>
		private const int ImageSelectorDrawing = 0;
		private const int ImageSelectorSurface = 1;
		private const int ImageSelectorCorridor = 2;
		private const int ImageSelectorCorridorOutOfDate = 3;
		private const int ImageSelectorSite = 4;
		private const int ImageSelectorPointGroup = 5;
		/// <summary>
		/// Indexes into ilEvents in the order InitializeComponent registers them: error, warning,
		/// info, write. The LogEvent overload without an index uses the error image.
		/// </summary>
		private const int ImageEventError = 0;
		private const int ImageEventWarning = 1;
		private const int ImageEventInfo = 2;
		private const int ImageEventWrite = 3;
		private ColumnHeader chSurfaceMaterialUTile;
		private ColumnHeader chSurfaceMaterialVTile;
		private Label labelTopCode;
		/// <summary>
		/// Export clears this for the length of an export so ExportForm_FormClosing cancels every
		/// close request; the finally block in Export sets it back.
		/// </summary>
		private bool allowFormClosing = true;
		/// <summary>
		/// Plan bounding box of the selected objects. Each value starts at the opposite extreme so
		/// the first coordinate seen replaces it; ComputeSceneShiftFromSelection resets them and
		/// the GetElementBoundary overloads widen them.
		/// </summary>
		private double sceneMinX = Double.MaxValue;
		private double sceneMinY = Double.MaxValue;
		private double sceneMaxX = Double.MinValue;
		private double sceneMaxY = Double.MinValue;
		/// <summary>
		/// Running counts shown in the status text during corridor analysis. The region and applied
		/// assembly counts grow across the whole export, while the subassembly count restarts for
		/// each region whose applied assemblies are extracted.
		/// </summary>
		private int totalExtractedRegions = 0;
		private int totalExtractedAppliedAssemblies = 0;
		private int totalExtractedAppliedSubassemblies = 0;
		/// <summary>
		/// Name of the corridor being extracted, kept so nested extraction steps can prefix their
		/// status text with it.
		/// </summary>
		private string currentElementName = string.Empty;

		/// <summary>
		/// Shared export model: the Gather methods add one element per listed object, selection
		/// flags are written into it, and corridor extraction fills its corridor elements. It also
		/// holds the baseline fingerprint tables and the gap assembly names.
		/// </summary>
		private readonly ExportContainer exportContainer = new ExportContainer();

		/// <summary>
		/// Refreshed by GetOptions before use; its MaterialMatcher is reloaded from the
		/// configuration file on every GetOptions call.
		/// </summary>
		private readonly ExportOptions exportOptions = new ExportOptions();
		/// <summary>
		/// Output tree written to disk at the end of Export. Extraction appends source info, the
		/// scene shift, surface meshes, sites and point groups to its Elements.
		/// </summary>
		private readonly VesperData vesperData = new VesperData(1, false);
		/// <summary>
		/// Mark points of the applied assembly currently being extracted. ExtractMarkPoints refills
		/// the list for each applied assembly, and ApplyMarkPoints reads it for every calculated
		/// point extracted after that.
		/// </summary>
		private readonly List<ExportCalculatedPoint> markPoints = new List<ExportCalculatedPoint>();

		/// <summary>
		/// The same relative key is opened under the current user hive first and under the local
		/// machine hive as a fallback; only the current user key is ever written.
		/// </summary>
		private const string UserRegistryPath = @"Software\Autodesk\Civil View\Exporter for Civil 3D 2012\3.2";
		private const string MachineRegistryPath = @"Software\Autodesk\Civil View\Exporter for Civil 3D 2012\3.2";

		private const string RegistryKeyMatConfigFile = "MaterialConfigFile";

		/// <summary>
		/// Starts as the configuration file next to the running assembly. The registry value read
		/// on load replaces it whenever either key can be opened, even if the value turns out to be
		/// missing.
		/// </summary>
		private string lastKnownConfigurationFile = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + @"\C3DVSP3D.vspcfg";

		/// <summary>
		/// Applied subassembly currently being extracted. It is set before that subassembly's links
		/// are read so each extracted link can record which subassembly it belongs to.
		/// </summary>
		private ExportAppliedSubAssembly currentExportAppliedSubAssembly = null;


		public ExportForm()
		{
			// LocalizeUi must run after InitializeComponent because it writes into the controls
			// that method creates.
			this.InitializeComponent();
			this.LocalizeUi();
		}

		/// <summary>
		/// Replaces the designer's fixed captions with strings looked up by key through Localizer.
		/// The close caption shown after an export is looked up separately in Export.
		/// </summary>
		private void LocalizeUi()
		{
			this.Text = Localizer.Get("ExpFormCaption2012");

			this.btnExport.Text = Localizer.Get("ExpFormBtnExport");
			this.btnCancel.Text = Localizer.Get("ExpFormBtnCancel");
			this.btnHelp.Text = Localizer.Get("ExpFormBtnHelp");

			this.btnSurfaceMaterialsLoad.Text = Localizer.Get("ExpFormBtnSurfMatLoad");
			this.btnSurfaceMaterialsEdit.Text = Localizer.Get("ExpFormBtnSurfMatEdit");

			this.gbCodeOptions.Text = Localizer.Get("ExpFormGrpCorridorCode");
			this.labelTopCode.Text = Localizer.Get("ExpFormLabelTopCode");

			this.chSurfaceMaterialMask.Text = Localizer.Get("ExpFormChMatMask");
			this.chSurfaceMaterialID.Text = Localizer.Get("ExpFormChMatId");
			this.chSurfaceMaterialType.Text = Localizer.Get("ExpFormChMatType");
			this.chSurfaceMaterialUTile.Text = Localizer.Get("ExpFormChUTile");
			this.chSurfaceMaterialVTile.Text = Localizer.Get("ExpFormChVTile");

			this.chEventInfo.Text = Localizer.Get("ExpFormEventChInfo");
			this.chEventData.Text = Localizer.Get("ExpFormEventChData");
		}

		/// <summary>
		/// Handle the "Load" event of the "ExportForm" control.
		/// </summary>
		private void ExportForm_Load(object sender, EventArgs e)
		{
			// Looks for the configuration path under the current user hive first; a missing key
			// leaves reg null and moves on to the machine hive.
			RegistryKey reg = Registry.CurrentUser.OpenSubKey(UserRegistryPath);

			if (reg != null)
			{
				this.lastKnownConfigurationFile = (string) reg.GetValue(RegistryKeyMatConfigFile);
				reg.Close();
			}

			// Falls back to the machine hive when the user key is missing or holds no path.
			// Example: a user key without the value yields null here, so the machine value is
			// tried; if that key is missing too, the field stays null and the label keeps its
			// designer text.
			if ((reg == null) || (string.IsNullOrEmpty(this.lastKnownConfigurationFile)))
			{
				reg = Registry.LocalMachine.OpenSubKey(MachineRegistryPath);

				if (reg != null)
				{
					this.lastKnownConfigurationFile = (string) reg.GetValue(RegistryKeyMatConfigFile);
					reg.Close();
				}
			}

			// Only the file name is shown; the full path stays in lastKnownConfigurationFile.
			if (!string.IsNullOrEmpty(this.lastKnownConfigurationFile))
			{
				this.lblLayerSurfaceMaterialMaskFile.Text = Path.GetFileName(this.lastKnownConfigurationFile);
			}

			// The tree is filled before options are read. GetOptions then resolves the
			// configuration file, loads it and stores its path in the registry, after which the
			// mask list can be filled from the loaded matcher.
			this.FillSelector();

			this.GetOptions();

			this.exportOptions.MaterialMatcher.FillListView(this.lvSurfaceMaterialMasks);
		}

		/// <summary>
		/// Handle the "FormClosing" event of the "this" control.
		/// </summary>
		private void ExportForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Cancelling the event keeps the dialog open during an export, whether the close comes
			// from the cancel button, the Escape key or the window frame.
			if (!this.allowFormClosing)
			{
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Only the export button and the tree are switched; the option controls stay usable.
		/// </summary>
		private void EnableControls(bool enable)
		{
			this.btnExport.Enabled = enable;
			this.tvSelector.Enabled = enable;
		}

		/// <summary>
		/// Logs the text with the error image and no object column.
		/// </summary>
		private void LogEvent(string eventText)
		{
			this.LogEvent(eventText, ImageEventError);
		}

		/// <summary>
		/// Appends one row and scrolls it into view, so the newest event is visible.
		/// </summary>
		private void LogEvent(string eventText, int imageIndex)
		{
			ListViewItem lvi = new ListViewItem(eventText);

			lvi.ImageIndex = imageIndex;

			this.lvEvents.Items.Add(lvi);
			this.lvEvents.EnsureVisible(this.lvEvents.Items.Count - 1);
		}

		/// <summary>
		/// The second column names the object the event concerns, such as an element name or a
		/// corridor and subassembly pair.
		/// </summary>
		private void LogEvent(string eventText, string name, int imageIndex)
		{
			ListViewItem lvi = new ListViewItem(eventText);

			lvi.ImageIndex = imageIndex;
			lvi.SubItems.Add(name);

			this.lvEvents.Items.Add(lvi);
			this.lvEvents.EnsureVisible(this.lvEvents.Items.Count - 1);
		}

		private void btnHelp_Click(object sender, EventArgs e)
		{
			// Opens the help topic for this panel through the AutoCAD help provider.
			Autodesk.AutoCAD.Internal.Forms.HelpProvider hp = new Autodesk.AutoCAD.Internal.Forms.HelpProvider();

			hp.InvokeHelp("IDH_AECC_CIVIL_VIEW_EXPORTER_PANEL");
		}

		private void btnSurfaceMaterialsLoad_Click(object sender, EventArgs e)
		{
			// Lets the user pick another material configuration file. The dialog opens in the
			// folder of the current file or, when no file is known, in the folder of the running
			// assembly.
			OpenFileDialog ofd = new OpenFileDialog();

			ofd.DefaultExt = Localizer.Get("OFDDefaultSurfaceMaterialMaskExtension");
			ofd.Title = Localizer.Get("OFDLoadSurfaceMaterialMask");
			ofd.Filter = Localizer.Get("OFDSurfaceMaterialMaskFilter");
			ofd.FilterIndex = 0;

			if (string.IsNullOrEmpty(this.lastKnownConfigurationFile))
			{
				ofd.InitialDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			}
			else
			{
				ofd.InitialDirectory = Path.GetDirectoryName(this.lastKnownConfigurationFile);
			}

			// Cancelling the dialog keeps the previous file, but GetOptions still runs below, so
			// the current file is re-read and the mask list refreshed either way.
			if (ofd.ShowDialog() == DialogResult.OK)
			{
				this.lblLayerSurfaceMaterialMaskFile.Text = Path.GetFileName(ofd.FileName);
				this.lastKnownConfigurationFile = ofd.FileName;
			}

			this.GetOptions();

			this.exportOptions.MaterialMatcher.FillListView(this.lvSurfaceMaterialMasks);
		}

		private void btnSurfaceMaterialsEdit_Click(object sender, EventArgs e)
		{
			try
			{
				// Opens the current configuration file in the text editor and blocks until the
				// editor closes, so the edited file can be re-read at once.
				Process wordpad = new Process();

				wordpad.StartInfo.FileName = "notepad.exe";
				wordpad.StartInfo.Arguments = this.exportOptions.MaterialMatcher.ConfigurationFile;
				wordpad.Start();
				wordpad.WaitForExit();

				// Re-reading after the editor closes shows the edited masks in the list.
				this.GetOptions();

				this.exportOptions.MaterialMatcher.FillListView(this.lvSurfaceMaterialMasks);
			}
			catch
			{
			}
		}

		/// <summary>
		/// Handle the "Click" event of the "btnExport" control.
		/// </summary>
		private void btnExport_Click(object sender, EventArgs e)
		{
			// Check states must be copied onto the export elements before the selected count below
			// is read.
			this.SelectorToSelection();

			// Refuses to export when nothing is checked or when the link code filter is empty;
			// ExtractLink compares link codes against that filter.
			if (this.exportContainer.SelectedElementsCount == 0)
			{
				MessageBox.Show(
					Localizer.Get("ErrSelectionErrorNoneSelected"), Localizer.Get("ErrSelectionErrorCaption"), MessageBoxButtons.OK, MessageBoxIcon.Warning);

				return;
			}
			else if (string.IsNullOrEmpty(this.tbTopCorridorCode.Text))
			{
				MessageBox.Show(
					Localizer.Get("ErrMissingCorridorCode"),
					Localizer.Get("ErrMissingCorridorCodeCaption"),
					MessageBoxButtons.OK,
					MessageBoxIcon.Warning);

				return;
			}

			// The default output name is the drawing name with a .vsp3d extension, placed in the
			// drawing's folder. For example, a drawing named Road.dwg gives Road.vsp3d.
			string drawing = Path.Combine(Gio.AeccDoc.Path, Gio.AeccDoc.Name);
			string drawingFileName = Path.GetFileNameWithoutExtension(drawing);

			SaveFileDialog sfd = new SaveFileDialog();

			sfd.DefaultExt = Localizer.Get("OFDDefaultExtension");
			sfd.Title = Localizer.Get("OFDExportFile");
			sfd.Filter = Localizer.Get("OFDFilter");
			sfd.FilterIndex = 1;
			sfd.RestoreDirectory = true;
			sfd.InitialDirectory = Gio.AeccDoc.Path;
			sfd.FileName = drawingFileName + ".vsp3d";

			// A cancelled save dialog ends the click without exporting.
			if (sfd.ShowDialog() == DialogResult.OK)
			{
				this.Export(sfd.FileName);
			}
		}

		/// <summary>
		/// Handle the "SizeChanged" event of the "lvSurfaceMaterialMasks" control.
		/// </summary>
		private void lvSurfaceMaterialMasks_SizeChanged(object sender, EventArgs e)
		{
			// Keeps the fixed columns at their designer widths and gives the remaining width to
			// the mask column. At the designer list width of 439 this gives 439 + 175 - 440 = 174.
			this.chSurfaceMaterialMask.Width = this.lvSurfaceMaterialMasks.Width + 175 - 440;
		}

		/// <summary>
		/// Handle the "SizeChanged" event of the "lvEvents" control.
		/// </summary>
		private void lvEvents_SizeChanged(object sender, EventArgs e)
		{
			// Same idea for the event list: at its designer width of 736 the data column gets 736
			// + 360 - 736 = 360, its designer width, and it then grows or shrinks pixel for pixel
			// with the list.
			this.chEventData.Width = this.lvEvents.Width + 360 - 736;
		}

		/// <summary>
		/// Copies drawing, shift and code settings into exportOptions, picks the configuration
		/// file, reloads the material matcher from it, hands options and file to the export
		/// container, and saves the path under the current user key. It runs on load, after each
		/// load or edit of the configuration, and at the start of Export, so the top code typed
		/// last is the one used.
		/// </summary>
		private void GetOptions()
		{
			this.exportOptions.UseShift = Gio.PerformSceneShift;

			this.exportOptions.DrawingFilePath = Gio.AeccDoc.Path;

			// Drawing name without extension, for example Road for Road.dwg.
			this.exportOptions.DrawingFileName = Path.GetFileNameWithoutExtension(Path.Combine(Gio.AeccDoc.Path, Gio.AeccDoc.Name));

			this.exportOptions.TopCorridorCode = this.tbTopCorridorCode.Text;

			// With no known path, the file named in the label is taken from the running assembly's
			// folder; at start-up that is the designer's default file name.
			if (string.IsNullOrEmpty(this.lastKnownConfigurationFile))
			{
				this.exportOptions.MaterialMatcher.ConfigurationFile = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), this.lblLayerSurfaceMaterialMaskFile.Text);
			}
			else
			{
				this.exportOptions.MaterialMatcher.ConfigurationFile = this.lastKnownConfigurationFile;
			}

			// Always read the configuration again.
			this.exportOptions.MaterialMatcher.ReadConfiguration(this.exportOptions.MaterialMatcher.ConfigurationFile);

			this.exportContainer.MaterialMatcherFile = this.exportOptions.MaterialMatcher.ConfigurationFile;
			this.exportContainer.UserOptions = this.exportOptions;

			// Save the last known configuration.
			RegistryKey reg = Registry.CurrentUser.CreateSubKey(UserRegistryPath);

			// Saving here lets the next session start with the file used last, whether it came
			// from the registry, the load dialog or the label.
			reg.SetValue(RegistryKeyMatConfigFile, this.exportOptions.MaterialMatcher.ConfigurationFile);
			reg.Close();
		}

		private void FillSelector()
		{
			// BeginUpdate stops the tree from repainting while nodes are added; EndUpdate at the
			// end redraws it once.
			this.tvSelector.BeginUpdate();

			// Add the drawing.
			string drawingName = Path.GetFileNameWithoutExtension(Gio.AeccDoc.Name);

			TreeNode root = new TreeNode(drawingName, ImageSelectorDrawing, ImageSelectorDrawing);

			// Category and drawing nodes carry an ExportNodeParent tag, which
			// SelectorNodeToSelection never marks as selected.
			root.Tag = new ExportNodeParent(Gio.AeccDoc.Name);
			root.StateImageIndex = (int)ProspectorNodeState.Checked;

			// Add all the elements of the drawing.
			try
			{
				// Categories are gathered in the order corridors, surfaces, sites, point groups.
				// Each gatherer returns null when it finds nothing, so empty categories get no
				// node, and each appends its elements to the export container. An exception from
				// one gatherer ends gathering: categories already attached stay, and the drawing
				// node is still shown.
				TreeNode node = this.GatherCorridors();

				if (node != null)
				{
					root.Nodes.Add(node);
				}

				node = this.GatherSurfaces();

				if (node != null)
				{
					root.Nodes.Add(node);
				}

				node = this.GatherSiteFeaturelines();

				if (node != null)
				{
					root.Nodes.Add(node);
				}
        
				node = this.GatherPointGroups();

				if (node != null)
				{
					root.Nodes.Add(node);
				}
			}
			catch
			{
			}

			// Run through the drawing to gather all that is selectable.
			this.tvSelector.Nodes.Add(root);
			// Sort reorders the nodes, so the order on screen need not follow the gathering order.
			this.tvSelector.Sort();
			this.tvSelector.ExpandAll();
				
			// End update.
			this.tvSelector.EndUpdate();
		}

		/// <summary>
		/// Gets the corridors.
		/// </summary>
		/// <returns>The corridors as tree node.</returns>
		private TreeNode GatherCorridors()
		{
			// Elements are collected in a local list and added to the container only when the
			// category node has children, so a drawing without listable corridors adds nothing.
			List<ExportElement> objectIds = new List<ExportElement>();

			TreeNode root = new TreeNode(Localizer.Get("TreeNodeCorridorsName"), ImageSelectorCorridor, ImageSelectorCorridor);

			root.Tag = new ExportNodeParent(Localizer.Get("TreeNodeCorridorsName"));
			root.StateImageIndex = (int)ProspectorNodeState.Checked;

			// Add all the elements of the drawing.
			try
			{
				// Gather baselines (corridors).
				for (int ci = 0; ci < Gio.RoadwayDoc.Corridors.Count; ci++)
				{
					ExportCorridor corridorExport;
					IAeccCorridor corridorCom = Gio.RoadwayDoc.Corridors.Item(ci);

					// Find a corridor baseline with at least one region.
					bool regionFlag = false;

					// A corridor is listed only if at least one baseline is processed and has two
					// or more sorted stations. For example, a processed baseline with stations 0
					// and 100 qualifies; one with only station 0 does not.
					for (int bi = 0; bi < corridorCom.Baselines.Count; bi++)
					{
						IAeccBaseline baseline = corridorCom.Baselines.Item(bi);
						double[] stations = baseline.GetSortedStations();

						// At least 2 stations needed for a region.
						if (stations.Length > 1 && baseline.IsProcessed)
						{
							regionFlag = true;
						}
					}

					if (!regionFlag)
					{
						continue;
					}

					TreeNode node = new TreeNode(corridorCom.DisplayName);

					// Out-of-date corridors are shown greyed and unchecked with no tag and are not
					// added to the export list, so they cannot be exported. Their nodes still
					// count toward the category, so a drawing with only out-of-date corridors
					// shows the category with nothing exportable in it.
					if (corridorCom.OutOfDate)
					{
						node.ImageIndex = ImageSelectorCorridorOutOfDate;
						node.SelectedImageIndex = ImageSelectorCorridorOutOfDate;
						node.ForeColor = Color.LightGray;
						node.StateImageIndex = (int)ProspectorNodeState.UnChecked;
						node.Tag = null;
					}
					else
					{
						corridorExport = new ExportCorridor(corridorCom.DisplayName, corridorCom.Handle, corridorCom.Description, corridorCom.Layer);

						node.ImageIndex = ImageSelectorCorridor;
						node.SelectedImageIndex = ImageSelectorCorridor;
						node.StateImageIndex = (int)ProspectorNodeState.Checked;

            objectIds.Add(corridorExport);
						node.Tag = corridorExport;
					}

					root.Nodes.Add(node);
				}
			}
			catch (Exception e)
			{
				// Any failure while walking the corridors is wrapped with a localized message and
				// rethrown to FillSelector.
				throw new ExportException(Localizer.Get("ExceptionGatheringCorridors"), e, ExportErrorReason.General);
			}

			// Add central node if anything is found.
			if (root.Nodes.Count == 0) 
			{
				return null;
			}
			else
			{
        this.exportContainer.Elements.AddRange(objectIds);
			}

			return root;
		}

		/// <summary>
		/// Gets all pointgroups.
		/// </summary>
		/// <returns>The pointgroups as tree node.</returns>
		private TreeNode GatherPointGroups()
		{
			List<ExportElement> objectIds = new List<ExportElement>();

			TreeNode root = new TreeNode(Localizer.Get("TreeNodePointGroupsName"), ImageSelectorPointGroup, ImageSelectorPointGroup);

			root.Tag = new ExportNodeParent(Localizer.Get("TreeNodePointGroupsName"));
			root.StateImageIndex = (int)ProspectorNodeState.Checked;

			// Add all the elements of the drawing.
			try
			{
				// Gather point groups.
				for (int ci = 0; ci < Gio.RoadwayDoc.PointGroups.Count; ci++)
				{
					// A point group that cannot be fetched, or that holds no points, is left out
					// without failing the whole category.
					IAeccPointGroup pointGroupCom = null;

					try
					{
						pointGroupCom = Gio.RoadwayDoc.PointGroups.Item(ci);
					}
					catch
					{
						// Continue regardless.
						continue;
					}

					if (pointGroupCom.PointCount == 0)
					{
						continue;
					}

					TreeNode node = new TreeNode(pointGroupCom.Name);
					// Point groups are given an empty layer name here.
					ExportPointGroup pointGroupExport = new ExportPointGroup(pointGroupCom.Name, pointGroupCom.Handle, pointGroupCom.Description, string.Empty);

					node.ImageIndex = ImageSelectorPointGroup;
					node.SelectedImageIndex = ImageSelectorPointGroup;
					node.StateImageIndex = (int)ProspectorNodeState.Checked;

					objectIds.Add(pointGroupExport);
					node.Tag = pointGroupExport;

					root.Nodes.Add(node);
				}
			}
			catch (Exception e)
			{
				throw new ExportException(Localizer.Get("ExceptionGatheringPointGroups"), e, ExportErrorReason.General);
			}

			// Add central node if anything is found.
			if (root.Nodes.Count == 0) 
			{
				return null;
			}
			else
			{
				this.exportContainer.Elements.AddRange(objectIds);
			}

			return root;
		}

		/// <summary>
		/// Gets the surfaces.
		/// </summary>
		/// <returns>The surfaces as tree node.</returns>
		private TreeNode GatherSurfaces()
		{
			ExportSurfaceType surfaceType = ExportSurfaceType.Undefined;

			List<ExportElement> objectIds = new List<ExportElement>();

			TreeNode root = new TreeNode(Localizer.Get("TreeNodeSurfacesName"), ImageSelectorSurface, ImageSelectorSurface);

			root.Tag = new ExportNodeParent(Localizer.Get("TreeNodeSurfacesName"));
			root.StateImageIndex = (int)ProspectorNodeState.Checked;

			// Add all the elements of the drawing.
			try
			{
				// Gather surfaces.
				for (int si = 0; si < Gio.AeccDoc.Surfaces.Count; si++)
				{
					IAeccSurface surfaceCom = Gio.AeccDoc.Surfaces[si];

					// Filter by type first.
					bool typeFlag = false;

					// A TIN surface is dropped when OutputTriangles is missing or empty. Grid, TIN
					// volume and grid volume surfaces are always skipped, as are types with no
					// case here, because typeFlag starts false.
					switch (surfaceCom.Type)
					{
						case AeccSurfaceType.aeccTinSurface:

							typeFlag = true;

							// Retrieve the points/triangle information and test it.
							// Gather only surfaces with triangles.
							IAeccTinSurface tinSurface = surfaceCom as IAeccTinSurface;

							if (tinSurface != null)
							{
								surfaceType = ExportSurfaceType.Tin;

								double[] triangles = tinSurface.OutputTriangles as double[];

								if (triangles != null)
								{
									if (triangles.Length == 0)
									{
										typeFlag = false;
									}
								}
								else
								{
									typeFlag = false;
								}
							}

							break;

						case AeccSurfaceType.aeccTinVolumeSurface:

							surfaceType = ExportSurfaceType.TinVolume;
							typeFlag = false;

							break;

						case AeccSurfaceType.aeccGridSurface:

							surfaceType = ExportSurfaceType.Grid;
							typeFlag = false;

							break;

						case AeccSurfaceType.aeccGridVolumeSurface:

							surfaceType = ExportSurfaceType.GridVolume;
							typeFlag = false;

							break;
					}

					if (!typeFlag)
					{
						continue;
					}

					TreeNode node = new TreeNode(surfaceCom.DisplayName);

					node.ImageIndex = ImageSelectorSurface;
					node.SelectedImageIndex = ImageSelectorSurface;
					node.StateImageIndex = (int)ProspectorNodeState.Checked;

					// The surface's material and the chosen surface type travel with the element
					// for later extraction.
					ExportSurface surfaceExport = new ExportSurface(surfaceCom.DisplayName, surfaceCom.Handle, surfaceCom.Description, surfaceCom.Layer, surfaceCom.Material, surfaceType);

					objectIds.Add(surfaceExport);
					node.Tag = surfaceExport;

					root.Nodes.Add(node);
				}
			}
			catch (Exception e)
			{
				throw new ExportException(Localizer.Get("ExceptionGatheringSurfaces"), e, ExportErrorReason.General);
			}

			// Add central node if anything is found.
			if (root.Nodes.Count == 0) 
			{
				return null;
			}
			else
			{
        this.exportContainer.Elements.AddRange(objectIds);
			}

			return root;
		}

		/// <summary>
		/// Gets the site featurelines.
		/// </summary>
		/// <returns>The site featurelines as tree node.</returns>
		private TreeNode GatherSiteFeaturelines()
		{
			List<ExportElement> objectIds = new List<ExportElement>();

			TreeNode root = new TreeNode(Localizer.Get("TreeNodeSitesName"), ImageSelectorSite, ImageSelectorSite);

			root.Tag = new ExportNodeParent(Localizer.Get("TreeNodeSitesName"));
			root.StateImageIndex = (int)ProspectorNodeState.Checked;

			try
			{
				// Gather sites.
				for (int si = 0; si < Gio.RoadwayDoc.Sites.Count; si++)
				{
					// Only sites with at least one feature line are listed; those feature lines
					// are read again from the site at export time.
					IAeccSite siteCom = Gio.RoadwayDoc.Sites.Item(si);

					if (siteCom.FeatureLines.Count == 0)
					{
						continue;
					}

					TreeNode node = new TreeNode(siteCom.DisplayName);

					node.ImageIndex = ImageSelectorSite;
					node.SelectedImageIndex = ImageSelectorSite;
					node.StateImageIndex = (int)ProspectorNodeState.Checked;

					ExportSite siteExport = new ExportSite(siteCom.DisplayName, siteCom.Handle, siteCom.Description, siteCom.Layer);

					objectIds.Add(siteExport);
					node.Tag = siteExport;

					root.Nodes.Add(node);
				}
			}
			catch (Exception e)
			{
				throw new ExportException(Localizer.Get("ExceptionGatheringSiteFeaturelines"), e, ExportErrorReason.General);
			}

			// Add central node if anything is found.
			if (root.Nodes.Count == 0) 
			{
				return null;
			}
			else
			{
        this.exportContainer.Elements.AddRange(objectIds);
			}

			return root;
		}

		/// <summary>
		/// Walks every tree from its root, so each export element's IsSelected matches its node's
		/// check state at the moment of export.
		/// </summary>
		private void SelectorToSelection()
		{
			foreach (TreeNode node in this.tvSelector.Nodes)
			{
				SelectorNodeToSelection(node);
			}
		}

		/// <summary>
		/// Only state image 0 counts as selected; unchecked (1) and intermediate (2) nodes do not.
		/// Tags of type NodeParent never get IsSelected. The flag is set or cleared to match the
		/// current check state.
		/// </summary>
		private static void SelectorNodeToSelection(TreeNode node)
		{
			// Tags that are not export elements, such as the null tag of an out-of-date corridor,
			// are skipped, but their children are still visited.
			ExportElement exportElement = node.Tag as ExportElement;

			if (exportElement != null && exportElement.ElementType != ExportElementType.NodeParent)
			{
				exportElement.IsSelected = node.StateImageIndex == (int)ProspectorNodeState.Checked;
			}

			// Run through the child nodes.
			foreach (TreeNode childNode in node.Nodes)
			{
				SelectorNodeToSelection(childNode);
			}
		}

		/// <summary>
		/// Exports the specified file name.
		/// </summary>
		/// <param name="fileName">Name of the file.</param>
		private void Export(string fileName)
		{
			// Ensure the export options are correct and current.
			this.GetOptions();

			// DoEvents lets the dialog repaint before the long extraction starts; the same call
			// recurs throughout extraction to keep the status text and progress visible.
			Application.DoEvents();

			// Clear the baselines.
			this.exportContainer.FingerprintedBaseBaselines.Clear();
			this.exportContainer.UniqueBaseBaselines.Clear();

			// Disable controls.
			this.EnableControls(false);

			// The event list fills the panel during the export so the log is readable.
			this.lvEvents.Dock = DockStyle.Fill;

			// Disable form closing.
			this.allowFormClosing = false;

			try
			{
				// Add global data.
				this.vesperData.Elements.Add(new VesperInfoCivil3DSource(exportOptions.DrawingFileName, exportOptions.DrawingFilePath, Gio.AppLand.Version));

				// Add scene shift.
				if (this.exportOptions.UseShift)
				{
					this.statusLabel.Text= Localizer.Get("MSGComputeSceneShift");

					// Progress in this phase counts one step per selected element; ExtractData
					// later resets the maximum and value for its own phase.
					this.progressBar.Maximum = this.exportContainer.SelectedElementsCount;
					this.progressBar.Value = 0;

					Application.DoEvents();

					this.ComputeSceneShiftFromSelection();

					this.vesperData.Elements.Add(new VesperInfoSceneShift(exportOptions.SceneShiftX, exportOptions.SceneShiftY));
				}

				// Start stopwatch.
				Stopwatch stopWatch = new Stopwatch();

				stopWatch.Start();

				// Process the data.
				this.ExtractData(this.exportOptions);

				// Post analysis reads the corridor strips, which GenerateVesperData builds at the
				// end of ExtractData, so it must follow that call.
				this.ExtractionPostAnalysis();

				// Stop stopwatch.
				stopWatch.Stop();

				// Display the time it took for extraction.
				float extractionTime = stopWatch.ElapsedMilliseconds / 1000f;

				this.LogEvent(
					string.Format(Localizer.Get("MSGExtractionTime"), extractionTime),
					ImageEventInfo);

				// Export debug information if wanted.
				if (Gio.DebugMode && Gio.DebugDigger)
				{
					DebugForm df = new DebugForm(this.exportContainer);

					if (Gio.DebugDiggerModal)
					{
						df.ShowDialog();
					}
					else
					{
						df.Show();
					}
				}

				// Write the file.
				this.vesperData.Write(fileName);

				// Finalization.
				this.LogEvent(Localizer.Get("MSGExportComplete"), ImageEventInfo);

				this.statusLabel.Text = Localizer.Get("MSGExportComplete");

				Application.DoEvents();
			}
			catch (Exception ex)
			{
				// Error.
				this.LogEvent(Localizer.Get("MSGExportFailed"), ImageEventError);

				// Any exception escaping extraction or writing ends up here. The failure is
				// logged, and the full exception text, including its type and stack trace, is
				// shown in a message box.
				MessageBox.Show(
					string.Format(CultureInfo.InvariantCulture, "{0} {1}", Localizer.Get("ErrorExporting"), ex),
					Localizer.Get("ErrExportFailure"),
					MessageBoxButtons.OK,
					MessageBoxIcon.Error);
			}
			finally
			{
				// Enable form closing.
				this.allowFormClosing = true;

				// Change the caption of the "Cancel" button to "Close".
				this.btnCancel.Text = Localizer.Get("ExpFormBtnClose");

				// Reset the progress bar.
				this.progressBar.Value = 0;
			}
		}

		/// <summary>
		/// Logs one warning per distinct subassembly name for each corridor element: first for
		/// strips that reported siamese raw feature line points, then for broken link sequences.
		/// Clearing the Hashtable between the two passes lets the same name appear once under each
		/// warning. Example: strips naming A, A and B give two warnings, one for A and one for B.
		/// </summary>
		private void ExtractionPostAnalysis()
		{
			for (int i = 0; i < this.exportContainer.Elements.Count; i++)
			{
				if (this.exportContainer.Elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					ExportCorridor corridor = this.exportContainer.Elements[i] as ExportCorridor;

					Hashtable loggedAssemblies = new Hashtable();

					for (int j = 0; j < corridor.Strips.Count; j++)
					{
						if (corridor.Strips[j].HadSiameseRawFeatureLinePoints)
						{
							for (int k = 0; k < corridor.Strips[j].SiameseSubAssemblyNames.Count; k++)
							{
								if (!loggedAssemblies.Contains(corridor.Strips[j].SiameseSubAssemblyNames[k]))
								{
									loggedAssemblies.Add(corridor.Strips[j].SiameseSubAssemblyNames[k], 0);

									// Add the warning log event.
									this.LogEvent(
										Localizer.Get("MSGCorridorHadSiamesePoints"),
										corridor.Name + @" / " + corridor.Strips[j].SiameseSubAssemblyNames[k],
										ImageEventWarning);
								}
							}
						}
					}

					loggedAssemblies.Clear();

					if (corridor.BrokenSequenceSubAssemblyNames.Count > 0)
					{
						for (int j = 0; j < corridor.BrokenSequenceSubAssemblyNames.Count; j++)
						{
							if (!loggedAssemblies.Contains(corridor.BrokenSequenceSubAssemblyNames[j]))
							{
								loggedAssemblies.Add(corridor.BrokenSequenceSubAssemblyNames[j], 0);

								// Add the warning log event.
								this.LogEvent(
									Localizer.Get("MSGCorridorHadBrokenLinkSequence"),
									corridor.Name + @" / " + corridor.BrokenSequenceSubAssemblyNames[j],
									ImageEventWarning);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Resets the bounds, widens them with the plan coordinates of every selected element, and
		/// turns the minimum into a whole-unit shift. Example: a minimum easting of 512345.7 gives
		/// Floor(-512345.7) = -512346, so that point lands at -0.3 once the shift is added.
		/// </summary>
		private void ComputeSceneShiftFromSelection()
		{
			this.sceneMinX = Double.MaxValue;
			this.sceneMinY = Double.MaxValue;
			this.sceneMaxX = Double.MinValue;
			this.sceneMaxY = Double.MinValue;

			for (int i = 0; i < this.exportContainer.Elements.Count; i++)
			{
				if (this.exportContainer.Elements[i].IsSelected)
				{
					switch (this.exportContainer.Elements[i].ElementType)
					{
						case ExportElementType.C3DSurface: 
						{
							this.GetElementBoundary(this.exportContainer.Elements[i] as ExportSurface);
							break;
						}

						case ExportElementType.C3DCorridor: 
						{
							this.GetElementBoundary(this.exportContainer.Elements[i] as ExportCorridor);
							break;
						}

						case ExportElementType.C3DSite: 
						{
							this.GetElementBoundary(this.exportContainer.Elements[i] as ExportSite);
							break;
						}

						case ExportElementType.C3DPointGroup: 
						{
							this.GetElementBoundary(this.exportContainer.Elements[i] as ExportPointGroup);
							break;
						}
					}

					// One progress step per selected element, whatever its type.
					this.progressBar.Value++;
				}
			}

			this.exportOptions.SceneShiftX = Math.Floor(-this.sceneMinX);
			this.exportOptions.SceneShiftY = Math.Floor(-this.sceneMinY);
		}

		/// <summary>
		/// A point group holds point numbers; each number is looked up among the drawing's points,
		/// and any point that cannot be found is skipped.
		/// </summary>
		private void GetElementBoundary(ExportPointGroup elm)
		{
			IAeccPointGroup pointGroup = this.FindElement(elm);

			if (pointGroup == null)
			{
				return;
			}

			int[] points = pointGroup.Points as int[];

			if (points != null)
			{
				for (int i = 0; i < points.Length; i++)
				{
					IAeccPoint point = null;
					try
					{
						point = Gio.RoadwayDoc.Points.Find(points[i]);
					}
					catch
					{
						// Continue.
						continue;
					}

					if (point != null)
					{
						if (point.Easting < this.sceneMinX)
						{
							this.sceneMinX = point.Easting;
						}

						if (point.Easting > this.sceneMaxX)
						{
							this.sceneMaxX = point.Easting;
						}

						if (point.Northing < this.sceneMinY)
						{
							this.sceneMinY = point.Northing;
						}

						if (point.Northing > this.sceneMaxY)
						{
							this.sceneMaxY = point.Northing;
						}
					}
				}
			}
		}

		/// <summary>
		/// Only TIN surfaces contribute. OutputTriangles is read as consecutive x, y, z triples, so
		/// i*3 and i*3+1 are the x and y of vertex i; 18 values give 6 vertices.
		/// </summary>
		private void GetElementBoundary(ExportSurface elm)
		{
			IAeccSurface surfaceCom = this.FindElement(elm);

			if (surfaceCom == null)
			{
				return;
			}

			switch (surfaceCom.Type)
			{
				case AeccSurfaceType.aeccGridSurface:
				case AeccSurfaceType.aeccGridVolumeSurface:
				case AeccSurfaceType.aeccTinVolumeSurface:

					return;

				case AeccSurfaceType.aeccTinSurface:

					IAeccTinSurface tin = surfaceCom as IAeccTinSurface;

					if (tin == null)
					{
						return;
					}

					double[] triangles = tin.OutputTriangles as double[];

					if (triangles != null)
					{
						for (int i = 0; i < triangles.Length / 3; i++)
						{
							int index = i * 3;

							if (triangles[index] < this.sceneMinX)
							{
								this.sceneMinX = triangles[index];
							}

							if (triangles[index] > this.sceneMaxX)
							{
								this.sceneMaxX = triangles[index];
							}

							if (triangles[index + 1] < this.sceneMinY)
							{
								this.sceneMinY = triangles[index + 1];
							}

							if (triangles[index + 1] > this.sceneMaxY)
							{
								this.sceneMaxY = triangles[index + 1];
							}
						}
					}

					break;
			}
		}

		/// <summary>
		/// Scans every point of every feature line on the main baseline and on each offset baseline
		/// of every corridor baseline; only the first two components of each XYZ are used.
		/// </summary>
		private void GetElementBoundary(ExportCorridor elm)
		{
			IAeccCorridor corridorCom = this.FindElement(elm);

			if (corridorCom == null)
			{
				return;
			}

			// Baselines.
			for (int bi = 0; bi < corridorCom.Baselines.Count; bi++)
			{
				IAeccBaseline baseline = corridorCom.Baselines.Item(bi);

				// Main baseline.
				for (int fi = 0; fi < baseline.MainBaselineFeatureLines.FeatureLinesCol.Count; fi++)
				{
					IAeccFeatureLines featureLines = baseline.MainBaselineFeatureLines.FeatureLinesCol.Item(fi);

					// Featurelines.
					for (int li = 0; li < featureLines.Count; li++)
					{
						IAeccFeatureLine featureLine = featureLines.Item(li);

						// Featureline points.
						for (int pi = 0; pi < featureLine.FeatureLinePoints.Count; pi++)
						{
							IAeccFeatureLinePoint point = featureLine.FeatureLinePoints.Item(pi);

							double[] xyz = point.XYZ as double[];

							if (xyz != null)
							{
								if (xyz[0] < this.sceneMinX)
								{
									this.sceneMinX = xyz[0];
								}

								if (xyz[0] > this.sceneMaxX)
								{
									this.sceneMaxX = xyz[0];
								}

								if (xyz[1] < this.sceneMinY)
								{
									this.sceneMinY = xyz[1];
								}

								if (xyz[1] > this.sceneMaxY)
								{
									this.sceneMaxY = xyz[1];
								}
							}
						}
					}
				}

				// Offset baseline.
				for (int oi = 0; oi < baseline.OffsetBaselineFeatureLinesCol.Count; oi++)
				{
					IAeccBaselineFeatureLines blFeatureLines = baseline.OffsetBaselineFeatureLinesCol.Item(oi);

					for (int fi = 0; fi < blFeatureLines.FeatureLinesCol.Count; fi++)
					{
						IAeccFeatureLines featureLines = blFeatureLines.FeatureLinesCol.Item(fi);

						// Featurelines.
						for (int li = 0; li < featureLines.Count; li++)
						{
							IAeccFeatureLine featureLine = featureLines.Item(li);

							// Featureline points.
							for (int pi = 0; pi < featureLine.FeatureLinePoints.Count; pi++)
							{
								IAeccFeatureLinePoint point = featureLine.FeatureLinePoints.Item(pi);

								double[] xyz = point.XYZ as double[];

								if (xyz != null)
								{
									if (xyz[0] < this.sceneMinX)
									{
										this.sceneMinX = xyz[0];
									}

									if (xyz[0] > this.sceneMaxX)
									{
										this.sceneMaxX = xyz[0];
									}

									if (xyz[1] < this.sceneMinY)
									{
										this.sceneMinY = xyz[1];
									}

									if (xyz[1] > this.sceneMaxY)
									{
										this.sceneMaxY = xyz[1];
									}
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Only the PI points of each site feature line are scanned, stepping three values per
		/// point.
		/// </summary>
		private void GetElementBoundary(ExportSite elm)
		{
			IAeccSite siteCom = this.FindElement(elm);

			if (siteCom == null)
			{
				return;
			}

			// Featurelines.
			for (int fi = 0; fi < siteCom.FeatureLines.Count; fi++)
			{
				IAeccLandFeatureLine featureLine = siteCom.FeatureLines.Item(fi);

				// PI points.
				double[] points = (double[]) featureLine.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI);

				if (points != null)
				{
					for (int pi = 0; pi < points.Length; pi += 3)
					{
						if (points[pi] < this.sceneMinX)
						{
							this.sceneMinX = points[pi];
						}

						if (points[pi] > this.sceneMaxX)
						{
							this.sceneMaxX = points[pi];
						}

						if (points[pi + 1] < this.sceneMinY)
						{
							this.sceneMinY = points[pi + 1];
						}

						if (points[pi + 1] > this.sceneMaxY)
						{
							this.sceneMaxY = points[pi + 1];
						}
					}
				}
			}
		}

		/// <summary>
		/// The FindElement overloads match by name, ignoring case under the invariant culture, and
		/// return the first hit or null. Point groups match on Name, the others on DisplayName, so
		/// two objects whose names differ only in case resolve to whichever comes first.
		/// </summary>
		private IAeccPointGroup FindElement(ExportPointGroup elm)
		{
			for (int i = 0; i < Gio.RoadwayDoc.PointGroups.Count; i++)
			{
				IAeccPointGroup pGroup = Gio.RoadwayDoc.PointGroups.Item(i);

				if (string.Compare(elm.Name, pGroup.Name, true, CultureInfo.InvariantCulture) == 0)
				{
					return pGroup;
				}
			}

			return null;
		}

		private IAeccSurface FindElement(ExportSurface elm)
		{
			for (int i = 0; i < Gio.AeccDoc.Surfaces.Count; i++)
			{
				IAeccSurface surface = Gio.AeccDoc.Surfaces[i];

				if (string.Compare(elm.Name, surface.DisplayName, true, CultureInfo.InvariantCulture) == 0)
				{
					return surface;
				}
			}

			return null;
		}

		private IAeccCorridor FindElement(ExportCorridor elm)
		{
			for (int i = 0; i < Gio.RoadwayDoc.Corridors.Count; i++)
			{
				IAeccCorridor corridor = Gio.RoadwayDoc.Corridors.Item(i);

				if (string.Compare(elm.Name, corridor.DisplayName, true, CultureInfo.InvariantCulture) == 0)
				{
					return corridor;
				}
			}

			return null;
		}

		private IAeccSite FindElement(ExportSite elm)
		{
			for (int i = 0; i < Gio.RoadwayDoc.Sites.Count; i++)
			{
				IAeccSite site = Gio.RoadwayDoc.Sites.Item(i);

				if (string.Compare(elm.Name, site.DisplayName, true, CultureInfo.InvariantCulture) == 0)
				{
					return site;
				}
			}

			return null;
		}

		/// <summary>
		/// Gets the total number of corridor regions.
		/// </summary>
		/// <returns>The total number of corridor regions.</returns>
		private int GetTotalNumberOfCorridorRegionsAndAppliedAssemblies()
		{
			// Gap assembly names are gathered here, so they exist before the region extraction
			// consults them; both steps happen only when a corridor is selected.
			this.GatherGapAssemblyNames();

			int totalNumberOfRegionsAndAppliedAsms = 0;

			for (int i = 0; i < this.exportContainer.Elements.Count; i++)
			{
				if (this.exportContainer.Elements[i].IsSelected)
				{
					switch (this.exportContainer.Elements[i].ElementType)
					{
						case ExportElementType.C3DCorridor:
						{
							IAeccCorridor corridor = this.FindElement(this.exportContainer.Elements[i] as ExportCorridor);

							if (corridor != null)
							{
								// Run through the baselines.
								for (int j = 0; j < corridor.Baselines.Count; j++)
								{
									IAeccBaseline baseline = corridor.Baselines.Item(j);

									totalNumberOfRegionsAndAppliedAsms += baseline.BaselineRegions.Count;

									for (int k = 0; k < baseline.BaselineRegions.Count; k++)
									{
										IAeccBaselineRegion baselineRegion = baseline.BaselineRegions.Item(k);

										// Only add applied assemblies if its name isn't gathered in the list of gap assemblies.
										if (!this.exportContainer.GapAssemblyNames.Contains(baselineRegion.AssemblyDbEntity.Name))
										{
											totalNumberOfRegionsAndAppliedAsms += baselineRegion.AppliedAssemblies.Count;
										}

										// Add all the applied assemblies for revised gap-calculations.
										if (Gio.ExtractCorridorAssembliesByStation)
										{
											totalNumberOfRegionsAndAppliedAsms += baselineRegion.AppliedAssemblies.Count;
										}
									}
								}
							}

							break;
						}
					}
				}
			}

			return totalNumberOfRegionsAndAppliedAsms;
		}

		/// <summary>
		/// Adds to the container's GapAssemblyNames every assembly that no subassembly in the
		/// drawing belongs to. Each assembly's display name is recorded, then the owning assembly
		/// name of every subassembly marks the matching entries, and unmarked names are added.
		/// Example: with assemblies A and B and every subassembly owned by A, only B is added.
		/// </summary>
		private void GatherGapAssemblyNames()
		{
			int subAsmCount = Gio.RoadwayDoc.Subassemblies.Count;
			int asmCount = Gio.RoadwayDoc.Assemblies.Count;

			if (asmCount == 0)
			{
				return;
			}

			// Gather all the assembly names.
			string[] assemblyNames = new string[asmCount];

			for (int i = 0; i < asmCount; i++)
			{
				IAeccAssembly asmCom = Gio.RoadwayDoc.Assemblies.Item(i);

				assemblyNames[i] = asmCom.DisplayName;
			}

			// Now run through the unique subassemblies, for each match mark the flag array.
			bool[] matchArray = new bool[asmCount];

			for (int i = 0; i < subAsmCount; i++)
			{
				IAeccSubassembly subAsmCom = Gio.RoadwayDoc.Subassemblies.Item(i);

				// Reading Assembly on a subassembly with no owning assembly throws; that
				// subassembly then marks nothing.
				try
				{
					// If the subassembly is not part of an assembly, this will throw an invalid interface exception.
					IAeccAssembly asmCom = subAsmCom.Assembly;

					string name = asmCom.Name;

					for (int j = 0; j < asmCount; j++)
					{
						if (matchArray[j])
						{
							continue;
						}

						// Unlike FindElement, this match is case-sensitive, and entries already
						// marked are skipped.
						if (string.Compare(assemblyNames[j], name, false, CultureInfo.InvariantCulture) == 0)
						{
							matchArray[j] = true;
							continue;
						}
					}
				}
				catch
				{
					// Cannot do anything.
				}
			}

			for (int i = 0; i < asmCount; i++)
			{
				if (!matchArray[i])
				{
					this.exportContainer.GapAssemblyNames.Add(
						assemblyNames[i],
						true);
				}
			}
		}

		/// <summary>
		/// Extracts the data.
		/// </summary>
		private void ExtractData(ExportOptions options)
		{
			this.progressBar.Maximum = this.exportContainer.SelectedElementsCount;
			this.progressBar.Value = 0;
			
			bool corridorSelected = false;

			for (int i = 0; i < this.exportContainer.Elements.Count; i++)
			{
				// Stops at the first selected corridor; one is enough to add the corridor steps.
				if (this.exportContainer.Elements[i].IsSelected && 
					this.exportContainer.Elements[i].ElementType == ExportElementType.C3DCorridor)
				{
					corridorSelected = true;

					break;
				}
			}

			if (corridorSelected)
			{
				this.progressBar.Maximum += this.GetTotalNumberOfCorridorRegionsAndAppliedAssemblies();
			}

			for (int i = 0; i < this.exportContainer.Elements.Count; i++)
			{
				if (this.exportContainer.Elements[i].IsSelected)
				{
					switch (this.exportContainer.Elements[i].ElementType)
					{
						case ExportElementType.C3DSurface: 
						{
							this.Extract(options, this.exportContainer.Elements[i] as ExportSurface);
							break;
						}
						
						case ExportElementType.C3DCorridor: 
						{
							this.Extract(options, this.exportContainer.Elements[i] as ExportCorridor);
							break;
						}

						case ExportElementType.C3DSite: 
						{
							this.Extract(options, this.exportContainer.Elements[i] as ExportSite);
							break;
						}

						case ExportElementType.C3DPointGroup:
						{
							this.Extract(options, this.exportContainer.Elements[i] as ExportPointGroup);
							break;
						}
					}

					this.progressBar.Value++;
				}
			}

			// Corridor output is generated only after every selected element has been extracted.
			this.GenerateVesperData(options);
		}

		/// <summary>
		/// Builds strips for each selected corridor from the top code and the material matcher,
		/// then has the container write baselines, offset baselines, feature lines and corridor
		/// meshes into vesperData, in that order.
		/// </summary>
		private void GenerateVesperData(ExportOptions options)
		{
			// Generate the code strips before performing the vesper export.
			for (int i = 0; i < this.exportContainer.Elements.Count; i++)
			{
				if (this.exportContainer.Elements[i].IsSelected)
				{
					if (this.exportContainer.Elements[i].ElementType == ExportElementType.C3DCorridor)
					{
						ExportCorridor corridor = this.exportContainer.Elements[i] as ExportCorridor;

						corridor.GenerateStrips(options.TopCorridorCode, options.MaterialMatcher);
					}
				}
			}

			this.exportContainer.VesperGenBaselines(vesperData, options.TopCorridorCode);
			this.exportContainer.VesperGenOffsetBaselines(vesperData, options.TopCorridorCode);
			this.exportContainer.VesperGenFeaturelines(vesperData, options.TopCorridorCode, options.MaterialMatcher);
			this.exportContainer.VesperGenCorridorMeshes(vesperData, options.TopCorridorCode, options.MaterialMatcher);
		}

		/// <summary>
		/// Looks the surface up again by name, since the element stores only the name. A missing
		/// surface, or one of an unsupported type, gets an ErrorCondition and an error row and is
		/// not marked as exported.
		/// </summary>
		private void Extract(ExportOptions options, ExportSurface elm)
		{
			IAeccSurface surfaceCom = this.FindElement(elm);

			// Check if it exists and has the expected type, cast it.
			if (surfaceCom == null)
			{
				elm.ErrorCondition = Localizer.Get("MSGUnableToFind");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			// Add the write log event.
			this.LogEvent(Localizer.Get("MSGExportingSurface"), elm.Name, ImageEventWrite);

			this.statusLabel.Text = Localizer.Get("MSGExporting") + elm.Name;

			Application.DoEvents();

			switch (surfaceCom.Type)
			{
				case AeccSurfaceType.aeccTinSurface:
				{
					IAeccTinSurface tSurface = surfaceCom as IAeccTinSurface;

					// A TIN-typed surface that does not cast to IAeccTinSurface is reported as a
					// cast failure.
					if (tSurface == null)
					{
						elm.ErrorCondition = Localizer.Get("MSGCastFailed");

						// Add the warning log event.
						this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

						return;
					}

					this.Extract(options, elm, tSurface);

					break;
				}

				case AeccSurfaceType.aeccGridSurface:
				case AeccSurfaceType.aeccGridVolumeSurface:
				case AeccSurfaceType.aeccTinVolumeSurface:

					elm.ErrorCondition = Localizer.Get("MSGUnsupported");

					// Add the warning log event.
					this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

					break;
			}
		}

		/// <summary>
		/// Builds one triangle mesh from OutputTriangles with the matched material and tiling,
		/// shifted by the current scene shift, and attaches a surface tag that describes the
		/// source. Any failure while matching or building reports MSGFailedToCreateData and leaves
		/// IsExported false.
		/// </summary>
		private void Extract(ExportOptions options, ExportSurface elm, IAeccTinSurface tin)
		{

			// Extract the triangles.
			VesperTriangleMesh mesh = null;
			VesperTagCivil3DSurface surfaceInfo = null;

			// Material 0 with 1.0 by 1.0 tiling is passed to the matcher along with the surface's
			// name, layer, material and style; the result supplies the id and tiling.
			MaterialMatchData matchData = new MaterialMatchData(0, 1.0f, 1.0f);

			double[] triangles = tin.OutputTriangles as double[];

			if (triangles == null)
			{
				elm.ErrorCondition = Localizer.Get("MSGObtainingData");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			try
			{
				// Check for material matching.
				MaterialMatchData data = options.MaterialMatcher.Match(
					tin.Name,
					tin.Layer,
					tin.Material,
					tin.StyleName,
					matchData);

				elm.MaterialId = data.MaterialId;
				elm.MappingURepeat = data.URepeat;
				elm.MappingVRepeat = data.VRepeat;

				// Mesh.
				mesh = new VesperTriangleMesh();

				mesh.Name = elm.Name;

				// The mesh is built with the id exactly as matched, before its sign is dropped
				// below.
				mesh.FromSurfacePoints(triangles, elm.MaterialId, elm.MappingURepeat, elm.MappingVRepeat, exportOptions.SceneShiftX, exportOptions.SceneShiftY);

				// Surface information.
				int rawPointsLength = triangles.Length;
				// Nine values per triangle (three vertices of x, y, z), so 90 values give 10
				// triangles.
				int rawTriangleCount = rawPointsLength / 9;

				// Check for negative information.
				if (elm.MaterialId < 0)
				{
					// The tag receives the absolute id; for example, a matched id of -3 builds the
					// mesh with -3 and records 3 in the tag.
					elm.MaterialId = -elm.MaterialId;
				}

				surfaceInfo = new VesperTagCivil3DSurface(
					elm.Handle,
					elm.Description,
					elm.LayerName,
					elm.Material,
					elm.MaterialId,
					elm.MappingURepeat,
					elm.MappingVRepeat,
					rawPointsLength,
					rawTriangleCount);
			}
			catch
			{
				elm.ErrorCondition = Localizer.Get("MSGFailedToCreateData");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			// Add the surface to the mesh and the mesh to the vesper tree.
			mesh.AddElement(surfaceInfo);
			// Only a fully built mesh reaches the output tree and marks the element as exported.
			vesperData.Elements.Add(mesh);

			// Finalize.
			elm.IsExported = true;
		}

		/// <summary>
		/// Finds the corridor, logs the start, and runs the full corridor extraction. With
		/// Gio.DebugExceptions set, an exception propagates to Export and ends the whole export;
		/// otherwise only this corridor is logged as failed and the remaining elements continue.
		/// </summary>
		private void Extract(ExportOptions options, ExportCorridor elm)
		{
			// Access the COM object.
			IAeccCorridor corridor = this.FindElement(elm);

			if (corridor == null)
			{
				elm.ErrorCondition = Localizer.Get("MSGUnableToFind");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			// Add the write log event.
			this.LogEvent(Localizer.Get("MSGExportingCorridor"), elm.Name, ImageEventWrite);

			// Nested extraction steps read this name for their status text.
			this.currentElementName = elm.Name;

			this.statusLabel.Text = Localizer.Get("MSGExporting") + this.currentElementName;

			Application.DoEvents();

			// Extract to export objects.
			try
			{
				this.Extract(options, elm, corridor);
			}
			catch (Exception ex)
			{
				if (Gio.DebugExceptions)
				{
					throw ex;
				}

				elm.ErrorCondition = Localizer.Get("MSGFailedToCreateData");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			// Finalize.
			elm.IsExported = true;
		}

		/// <summary>
		/// Copies the code set style, the triangle side limit and the feature line code settings,
		/// then extracts every baseline in order and records the elapsed time on the element.
		/// </summary>
		private void Extract(ExportOptions options, ExportCorridor elm, IAeccCorridor corridor)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Data import.
			elm.CodeSetStyleName = corridor.CodeSetStyleName;
			elm.MaxTriangleSideLength = corridor.MaximumTriangleSideLength;

			// Feature Line Codes.
			int codeCount = corridor.FeatureLineCodeInfos.Count;

			for (int i = 0; i < codeCount; i++)
			{
				ExportFeatureLineCodeInfo flci = new ExportFeatureLineCodeInfo();

				// Map.
				flci.CodeName = corridor.FeatureLineCodeInfos.Item(i).CodeName;
				flci.IsConnect = corridor.FeatureLineCodeInfos.Item(i).IsConnect;
				flci.IsDraw = corridor.FeatureLineCodeInfos.Item(i).IsDraw;

				elm.CodeInfos.Add(flci);
			}

			// Baselines.
			int blCount = corridor.Baselines.Count;

			for (int i = 0; i < blCount; i++)
			{
				ExportBaseLine exportBaseLine = new ExportBaseLine();

				IAeccBaseline baseLine = corridor.Baselines.Item(i);

				this.Extract(exportBaseLine, baseLine);

				elm.BaseLines.Add(exportBaseLine);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			elm.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Copies alignment, profile and station data and registers the baseline's fingerprint. It
		/// then samples the centre line at each sorted station and extracts the regions, and,
		/// depending on flags, applied assemblies by station and all feature lines.
		/// </summary>
		private void Extract(ExportBaseLine exportBaseLine, IAeccBaseline baseLine)
		{
			this.statusLabel.Text = string.Format(@"{0} : {1}", this.currentElementName, Localizer.Get("MSGExtractBaseline"));

			Application.DoEvents();

			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Data import.
			exportBaseLine.TypeName = baseLine.Type.ToString();

			// Alignment.
			exportBaseLine.AlignmentName = baseLine.Alignment.Name;
			exportBaseLine.Description = baseLine.Alignment.Description;

			// Profile.
			exportBaseLine.ProfileName = baseLine.Profile.Name;

			// Baseline region parameters.
			exportBaseLine.StartStation = baseLine.StartStation;
			exportBaseLine.EndStation = baseLine.EndStation;
			exportBaseLine.SortedStations = baseLine.GetSortedStations();

			// Unique id for the main baseline.
			exportBaseLine.UniqueId = this.GetUniqueFingerprint(exportBaseLine, baseLine);

			// Fingerprinting comes before the regions, so applied subassemblies hooked to this
			// main baseline can later find its id. Each sorted station is converted at offset 0
			// and elevation 0, giving one XYZ per station on the baseline itself.
			for (int i = 0; i < exportBaseLine.SortedStations.Length; i++)
			{
				double[] Soe = { exportBaseLine.SortedStations[i], 0, 0 };

				double[] xyz = (double[]) baseLine.StationOffsetElevationToXYZ(Soe);

				exportBaseLine.Xyz.Add(new GeoVector3D(xyz[0], xyz[1], xyz[2]));
			}

			// Regions.
			int bRegionsCount = baseLine.BaselineRegions.Count;

			for (int i = 0; i < bRegionsCount; i++)
			{
				this.statusLabel.Text = string.Format(@"{0} : {1} ({2})", this.currentElementName, Localizer.Get("MSGExtractRegion"), i);

				Application.DoEvents();

				ExportBaseLineRegion exportBaseLineRegion = new ExportBaseLineRegion();

				IAeccBaselineRegion baselineRegion = baseLine.BaselineRegions.Item(i);

				this.Extract(exportBaseLineRegion, baselineRegion);

				exportBaseLine.Regions.Add(exportBaseLineRegion);
			}

			// Applied asms by station.
			if (Gio.ExtractCorridorAssembliesByStation)
			{
				// By-station extraction asks the baseline for the applied assembly at each sorted
				// station, one per station.
				for (int i = 0; i < exportBaseLine.SortedStations.Length; i++)
				{
					ExportAppliedAssembly asm = new ExportAppliedAssembly();

					IAeccAppliedAssembly appliedAssemblyCom = baseLine.get_AppliedAssembly(exportBaseLine.SortedStations[i]);

					this.Extract(asm, appliedAssemblyCom);
					exportBaseLine.AppliedAssembliesByStation.Add(asm);
				}
			}

			// Everything.
			if (Gio.ExtractCorridorEverything)
			{
				// Main.
				exportBaseLine.MainBaseLineFeatureLines.CodeNames = baseLine.MainBaselineFeatureLines.CodeNames;
				exportBaseLine.MainBaseLineFeatureLines.HardcodedOffsetBaselineName = baseLine.MainBaselineFeatureLines.HardcodedOffsetBaselineName;
				exportBaseLine.MainBaseLineFeatureLines.IsMainBaseline = baseLine.MainBaselineFeatureLines.IsMainBaseline;

				exportBaseLine.MainBaseLineFeatureLines.FeatureLinesCol.CodeNames = baseLine.MainBaselineFeatureLines.FeatureLinesCol.CodeNames;

				// With Gio.ExtractCorridorEverything set, the main baseline's feature line groups
				// and the feature lines of each offset baseline are copied as well.
				for (int i = 0; i < baseLine.MainBaselineFeatureLines.FeatureLinesCol.Count; i++)
				{
					ExportFeatureLines feature = new ExportFeatureLines();

					IAeccFeatureLines linesDef = baseLine.MainBaselineFeatureLines.FeatureLinesCol.Item(i);

					this.Extract(feature, linesDef);

					exportBaseLine.MainBaseLineFeatureLines.FeatureLinesCol.FeatureLines.Add(feature);
				}

				// Offset baseline feature lines.
				int offsetCount = baseLine.OffsetBaselineFeatureLinesCol.Count;

				for (int i = 0; i < offsetCount; i++)
				{
					ExportBaseLineFeatureLines blFeature = new ExportBaseLineFeatureLines();

					IAeccBaselineFeatureLines blFeatureLines = baseLine.OffsetBaselineFeatureLinesCol.Item(i);

					this.Extract(blFeature, blFeatureLines);
					exportBaseLine.OffsetBaseLineFeatureLines.Add(blFeature);
				}
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportBaseLine.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Copies a feature line group's code info and every feature line in it, timing the whole
		/// group.
		/// </summary>
		private void Extract(ExportFeatureLines exportFeatureLines, IAeccFeatureLines featureLines)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Featurelinecodeinfo.
			exportFeatureLines.FeatureLineCodeInfo.CodeName = featureLines.FeatureLineCodeInfo.CodeName;
			exportFeatureLines.FeatureLineCodeInfo.IsConnect = featureLines.FeatureLineCodeInfo.IsConnect;
			exportFeatureLines.FeatureLineCodeInfo.IsDraw = featureLines.FeatureLineCodeInfo.IsDraw;

			// Featurelines.
			int flCount = featureLines.Count;

			for (int i = 0; i < flCount; i++)
			{
				ExportFeatureLine featureLine = new ExportFeatureLine();

				IAeccFeatureLine aeccFl = featureLines.Item(i);

				// Data import.
				this.Extract(featureLine, aeccFl);

				exportFeatureLines.FeatureLines.Add(featureLine);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportFeatureLines.ExtractionTimeMs = msTime;
		}

		private void Extract(ExportFeatureLine exportFeatureLine, IAeccFeatureLine featureLine)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Data.
			exportFeatureLine.CodeName = featureLine.CodeName;

			// Point.
			int pointCount = featureLine.FeatureLinePoints.Count;

			for (int i = 0; i < pointCount; i++)
			{
				ExportFeatureLinePoint exportPoint = new ExportFeatureLinePoint();

				IAeccFeatureLinePoint point = featureLine.FeatureLinePoints.Item(i);
				Extract(exportPoint, point);

				exportFeatureLine.FeatureLinePoints.Add(exportPoint);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportFeatureLine.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Copies the point into the three slots of the export point's own XYZ array.
		/// </summary>
		private static void Extract(ExportFeatureLinePoint exportPoint, IAeccFeatureLinePoint point)
		{
			exportPoint.IsBreak = point.IsBreak;
			exportPoint.Station = point.Station;

			double[] xyz = (double[]) point.XYZ;

			exportPoint.XYZ[0] = xyz[0];
			exportPoint.XYZ[1] = xyz[1];
			exportPoint.XYZ[2] = xyz[2];
		}

		/// <summary>
		/// Copies the code names, the offset baseline name and the main-baseline flag, then every
		/// feature line group.
		/// </summary>
		private void Extract(ExportBaseLineFeatureLines exportBaseLineFeatureLines, IAeccBaselineFeatureLines baseLineFeatureLines)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			exportBaseLineFeatureLines.CodeNames = baseLineFeatureLines.CodeNames;
			exportBaseLineFeatureLines.HardcodedOffsetBaselineName = baseLineFeatureLines.HardcodedOffsetBaselineName;
			exportBaseLineFeatureLines.IsMainBaseline = baseLineFeatureLines.IsMainBaseline;

			exportBaseLineFeatureLines.FeatureLinesCol.CodeNames = baseLineFeatureLines.FeatureLinesCol.CodeNames;

			// Featurelines.
			int flCount = baseLineFeatureLines.FeatureLinesCol.Count;

			for (int i = 0; i < flCount; i++)
			{
				ExportFeatureLines featureLine = new ExportFeatureLines();

				IAeccFeatureLines aeccFl = baseLineFeatureLines.FeatureLinesCol.Item(i);

				// Data import.
				this.Extract(featureLine, aeccFl);

				exportBaseLineFeatureLines.FeatureLinesCol.FeatureLines.Add(featureLine);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportBaseLineFeatureLines.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Advances progress once per region and copies the stations and assembly data. It then
		/// extracts every offset baseline in the region by type, and then the region's applied
		/// assemblies unless the region's assembly is a gap assembly.
		/// </summary>
		private void Extract(ExportBaseLineRegion exportRegion, IAeccBaselineRegion region)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			this.totalExtractedRegions++;

			this.progressBar.Value++;

			// Data import.
			exportRegion.StartStation = region.StartStation;
			exportRegion.EndStation = region.EndStation;
			exportRegion.SortedStations = region.GetSortedStations();

			if (Gio.ExtractCorridorEverything)
			{
				exportRegion.AdditionalStations = region.GetAdditionalStations();
			}

			IAeccAssembly assembly = region.AssemblyDbEntity;

			exportRegion.AssemblyDbEntity.CodeSetStyleName = assembly.CodeSetStyleName;
			exportRegion.AssemblyDbEntity.Name = assembly.DisplayName;
			exportRegion.AssemblyDbEntity.Description = assembly.Description;
			exportRegion.AssemblyDbEntity.LayerName = assembly.Layer;
			exportRegion.AssemblyDbEntity.Handle = assembly.Handle;

			// Offset baselines.
			// Always extract the names.
			exportRegion.OffsetBaselines.OffsetBaselineNames = region.OffsetBaselines.OffsetBaselineNames;

			// Offset baselines are extracted before the applied assemblies because applied
			// subassemblies hooked to them look up their fingerprint, which must already exist.
			for (int i = 0; i < region.OffsetBaselines.Count; i++)
			{
				this.statusLabel.Text = string.Format(@"{0} : {1} ({2})", this.currentElementName, Localizer.Get("MSGExtractOffsetBaseline"), i);

				Application.DoEvents();

				IAeccBaseBaseline baseBaseline = region.OffsetBaselines.Item(i);

				// Plain, offset and hardcoded offset baselines each get their own export type; any
				// other type is left out of the list.
				switch (baseBaseline.Type)
				{
					case AeccCorridorBaselineType.aeccCorridorBaselineTypeBaseline:
					{
						ExportBaseBaseLine baseLine = new ExportBaseBaseLine();

						this.Extract(baseLine, baseBaseline);

						exportRegion.OffsetBaselines.BaseBaseLines.Add(baseLine);

						break;
					}

					case AeccCorridorBaselineType.aeccCorridorBaselineTypeOffsetBaseline:
					{
						ExportOffsetBaseLine offsetLine = new ExportOffsetBaseLine();

						IAeccOffsetBaseline aeccOffsetBaseline = baseBaseline as IAeccOffsetBaseline;

						this.ExtractOffsetBaseLine(offsetLine, aeccOffsetBaseline);

						exportRegion.OffsetBaselines.BaseBaseLines.Add(offsetLine);

						break;
					}

					case AeccCorridorBaselineType.aeccCorridorBaselineTypeHardcodedOffsetBaseline:
					{
						ExportHardcodedOffsetBaseLine hOffsetLine = new ExportHardcodedOffsetBaseLine();

						IAeccHardcodedOffsetBaseline aeccHardcodedOffsetBaseline = baseBaseline as IAeccHardcodedOffsetBaseline;

						this.ExtractHardcodedOffsetBaseLine(hOffsetLine, aeccHardcodedOffsetBaseline);

						exportRegion.OffsetBaselines.BaseBaseLines.Add(hOffsetLine);

						break;
					}
				}
			}

			// Applied assemblies stations.
			if (Gio.ExtractCorridorEverything)
			{
				exportRegion.AppliedAssemblies.Stations = region.AppliedAssemblies.Stations;
			}

			// Only extract applied assemblies if its name isn't gathered in the list of gap assemblies.
			if (!exportContainer.GapAssemblyNames.Contains(exportRegion.AssemblyDbEntity.Name))
			{
				// Reset the extracted applied assemblies counter.
				this.totalExtractedAppliedSubassemblies = 0;

				// Applied assemblies.
				for (int i = 0; i < region.AppliedAssemblies.Count; i++)
				{
					// Gap assemblies are skipped here just as
					// GetTotalNumberOfCorridorRegionsAndAppliedAssemblies leaves them out of the
					// progress count; the subassembly counter reset above counts within this
					// region only.
					ExportAppliedAssembly exportApplAssembly = new ExportAppliedAssembly();

					IAeccAppliedAssembly appliedAssembly = region.AppliedAssemblies.Item(i);

					this.Extract(exportApplAssembly, appliedAssembly);
					exportRegion.AppliedAssemblies.AppliedAssemblies.Add(exportApplAssembly);
				}
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportRegion.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Identifies a base baseline by its type name, start and end stations and every sorted
		/// station, written in round-trip format and joined without separators. An unseen
		/// fingerprint gets the next id, counted from 0 in order of first sight, and its export
		/// object is stored under that id; a known fingerprint returns the id it already has.
		/// Passing null only looks up: an unseen fingerprint then returns -1 and nothing is stored.
		/// </summary>
		private int GetUniqueFingerprint(ExportBaseBaseLine exportBaseBaseLine, IAeccBaseBaseline baseBaseLine)
		{
			StringBuilder sb = new StringBuilder();

			sb.Append(baseBaseLine.Type.ToString());
			// Example: a plain baseline from 0 to 250.5 with stations 0, 125 and 250.5 yields its
			// type name followed by 0250.50125250.5.
			sb.Append(
				string.Format(
					CultureInfo.InvariantCulture,
					@"{0:R}{1:R}",
					baseBaseLine.StartStation,
					baseBaseLine.EndStation));

			// Straight from the interop.
			double[] Stations = baseBaseLine.GetSortedStations();

			for (int i = 0; i < Stations.Length; i++)
			{
				sb.Append(
					string.Format(
						CultureInfo.InvariantCulture,
						@"{0:R}",
						Stations[i]));
			}

			// Create the fingerprint string.
			string fingerPrint = sb.ToString();

			if (!exportContainer.FingerprintedBaseBaselines.ContainsKey(fingerPrint))
			{
				// New entry. Need to create a unique id.
				if (exportBaseBaseLine != null)
				{
					// The id equals the table size before insertion, so ids run 0, 1, 2 and so on,
					// and serve as keys into UniqueBaseBaselines.
					int id = exportContainer.FingerprintedBaseBaselines.Count;

					exportContainer.FingerprintedBaseBaselines.Add(fingerPrint, id);
					exportContainer.UniqueBaseBaselines.Add(id, exportBaseBaseLine);

					return id;
				}
				else
				{
					return -1;
				}
			}
			else
			{
				// Have a baseline with the exact same information.
				// Return the unique id assigned to it.
				return (int) exportContainer.FingerprintedBaseBaselines[fingerPrint];
			}
		}

		/// <summary>
		/// Copies a base baseline's alignment, profile and station data, registers its fingerprint,
		/// and samples it at each sorted station at offset 0 and elevation 0, the same way main
		/// baselines are sampled.
		/// </summary>
		private void Extract(ExportBaseBaseLine exportBaseBaseLine, IAeccBaseBaseline baseBaseLine)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Data import.
			exportBaseBaseLine.TypeName = baseBaseLine.Type.ToString();

			// Alignment.
			exportBaseBaseLine.Description = baseBaseLine.Alignment.Description;
			exportBaseBaseLine.AlignmentName = baseBaseLine.Alignment.Name;

			// Profile.
			exportBaseBaseLine.ProfileName = baseBaseLine.Profile.Name;

			// Baseline region parameters.
			exportBaseBaseLine.StartStation = baseBaseLine.StartStation;
			exportBaseBaseLine.EndStation = baseBaseLine.EndStation;
			exportBaseBaseLine.SortedStations = baseBaseLine.GetSortedStations();

			// Unique id.
			// Pass on the vesper object as well so the baseline is also added.
			exportBaseBaseLine.UniqueId = this.GetUniqueFingerprint(exportBaseBaseLine, baseBaseLine);

			for (int i = 0; i < exportBaseBaseLine.SortedStations.Length; i++)
			{
				double[] Soe = { exportBaseBaseLine.SortedStations[i], 0, 0 };

				double[] xyz = (double[]) baseBaseLine.StationOffsetElevationToXYZ(Soe);

				exportBaseBaseLine.Xyz.Add(new GeoVector3D(xyz[0], xyz[1], xyz[2]));
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportBaseBaseLine.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Fills the common baseline data first, then the offset-specific names and main-baseline
		/// stations; the second fingerprint call finds the entry the first one made and returns the
		/// same id.
		/// </summary>
		private void ExtractOffsetBaseLine(ExportOffsetBaseLine exportOffsetBaseLine, IAeccOffsetBaseline offsetBaseLine)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Statics.
			this.Extract(exportOffsetBaseLine, offsetBaseLine);

			exportOffsetBaseLine.Name = offsetBaseLine.Name;
			exportOffsetBaseLine.Description = offsetBaseLine.Alignment.Description;
			exportOffsetBaseLine.AlignmentName = offsetBaseLine.Alignment.Name;
			exportOffsetBaseLine.ProfileName = offsetBaseLine.Profile.Name;

			exportOffsetBaseLine.StartStationOnMainBaseline = offsetBaseLine.StartStationOnMainBaseline;
			exportOffsetBaseLine.EndStationOnMainBaseline = offsetBaseLine.EndStationOnMainBaseline;
			exportOffsetBaseLine.UniqueId = this.GetUniqueFingerprint(exportOffsetBaseLine, offsetBaseLine);

			if (Gio.ExtractCorridorEverything)
			{
				this.Extract(exportOffsetBaseLine.RelatedOffsetBaselineFeatureLines, offsetBaseLine.RelatedOffsetBaselineFeatureLines);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportOffsetBaseLine.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Same steps as for offset baselines, but also copies the offset and elevation from the
		/// main baseline as a double array.
		/// </summary>
		private void ExtractHardcodedOffsetBaseLine(ExportHardcodedOffsetBaseLine exportOffsetBaseLine, IAeccHardcodedOffsetBaseline offsetBaseLine)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Statics.
			this.Extract(exportOffsetBaseLine, offsetBaseLine);

			exportOffsetBaseLine.Name = offsetBaseLine.Name;
			exportOffsetBaseLine.Description = offsetBaseLine.Alignment.Description;
			exportOffsetBaseLine.AlignmentName = offsetBaseLine.Alignment.Name;
			exportOffsetBaseLine.ProfileName = offsetBaseLine.Profile.Name;

			// Fill with default value safe.
			exportOffsetBaseLine.OffsetElevationFromMainBaseline = (double[]) offsetBaseLine.OffsetElevationFromMainBaseline;

			exportOffsetBaseLine.UniqueId = this.GetUniqueFingerprint(exportOffsetBaseLine, offsetBaseLine);

			if (Gio.ExtractCorridorEverything)
			{
				this.Extract(exportOffsetBaseLine.RelatedOffsetBaselineFeatureLines, offsetBaseLine.RelatedOffsetBaselineFeatureLines);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportOffsetBaseLine.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Advances progress once per applied assembly. If reading the subassembly count throws,
		/// the applied assembly is marked as a zero object and nothing else is read. Otherwise mark
		/// points are collected, each applied subassembly is extracted, and with
		/// Gio.ExtractCorridorEverything the assembly's own calculated points, links and shapes are
		/// copied too.
		/// </summary>
		private void Extract(ExportAppliedAssembly exportAppliedAsm, IAeccAppliedAssembly appliedAsm)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			this.totalExtractedAppliedAssemblies++;

			this.progressBar.Value++;

			// Data import.
			int subAsmCount = 0;

			try
			{
				subAsmCount = appliedAsm.AppliedSubassemblies.Count;
			}
			catch
			{
				// Applied assembly is likely a point assembly.
				exportAppliedAsm.AppliedSubassemblies.IsZeroObject = true;

				// Finish stats.
				sw.Stop();
				long zeroMsTime = sw.ElapsedMilliseconds;

				// SetParent stats.
				exportAppliedAsm.ExtractionTimeMs = zeroMsTime;

				return;
			}

			if (Gio.ExtractCorridorEverything)
			{
				// Object ids.
				exportAppliedAsm.AppliedSubassemblies.ObjectIds = appliedAsm.AppliedSubassemblies.ObjectIds;
			}
			
			// Mark points must be collected before the subassemblies, because their calculated
			// points receive the mark codes as they are extracted.
			this.ExtractMarkPoints(appliedAsm);

			// Applied subassemblies.
			for (int i = 0; i < appliedAsm.AppliedSubassemblies.Count; i++)
			{
				this.totalExtractedAppliedSubassemblies++;

				// The status text is refreshed only on every 50th subassembly (the 50th, 100th and
				// so on within the current region) to limit repainting.
				if (this.totalExtractedAppliedSubassemblies % 50 == 0)
				{
					this.statusLabel.Text = string.Format(
						@"{0} : {1} ({2}, {3}, {4})",
						this.currentElementName,
						Localizer.Get("MSGCorridorAnalysis"),
						this.totalExtractedRegions,
						this.totalExtractedAppliedAssemblies,
						this.totalExtractedAppliedSubassemblies);

					Application.DoEvents();
				}

				ExportAppliedSubAssembly exportApplSubAsm = new ExportAppliedSubAssembly();

				IAeccAppliedSubassembly appliedSubAsm = appliedAsm.AppliedSubassemblies.Item(i);

				this.Extract(exportApplSubAsm, appliedSubAsm);

				exportAppliedAsm.AppliedSubassemblies.AppliedSubAssemblies.Add(exportApplSubAsm);
			}

			if (Gio.ExtractCorridorEverything)
			{
				IAeccCalculatedPoints points = appliedAsm.GetPoints();

				for (int i = 0; i < points.Count; i++)
				{
					ExportCalculatedPoint p = new ExportCalculatedPoint();

					IAeccCalculatedPoint point = points.Item(i);

					this.Extract(p, point);

					exportAppliedAsm.CalculatedPoints.Add(p);
				}

				IAeccCalculatedLinks links = appliedAsm.GetLinks();

				for (int i = 0; i < links.Count; i++)
				{
					ExportCalculatedLink l = new ExportCalculatedLink();

					IAeccCalculatedLink link = links.Item(i);

					this.Extract(l, link);

					exportAppliedAsm.CalculatedLinks.Add(l);
				}

				IAeccCalculatedShapes shapes = appliedAsm.GetShapes();

				for (int i = 0; i < shapes.Count; i++)
				{
					ExportCalculatedShape s = new ExportCalculatedShape();

					IAeccCalculatedShape shape = shapes.Item(i);

					this.Extract(s, shape);

					exportAppliedAsm.CalculatedShapes.Add(s);
				}
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportAppliedAsm.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// A subassembly whose only output is a single calculated point, with no links or shapes,
		/// becomes a mark point that keeps its codes and its baseline XYZ. The list is cleared
		/// first, so it holds only the marks of the current applied assembly.
		/// </summary>
		private void ExtractMarkPoints(IAeccAppliedAssembly appliedAsm)
		{
			this.markPoints.Clear();

			for (int i = 0; i < appliedAsm.AppliedSubassemblies.Count; i++)
			{
				IAeccAppliedSubassembly appliedSub = appliedAsm.AppliedSubassemblies.Item(i);

				if (appliedSub.CalculatedLinks.Count == 0 &&
					appliedSub.CalculatedShapes.Count == 0 &&
					appliedSub.CalculatedPoints.Count == 1)
				{
					// Create a mark point.
					IAeccCalculatedPoint point = appliedSub.CalculatedPoints.Item(0);

					ExportCalculatedPoint markPoint = new ExportCalculatedPoint();

					for (int j = 0; j < point.CorridorCodes.Count; j++)
					{
						markPoint.CorridorCodes.Add(point.CorridorCodes.Item(j));
					}

					markPoint.StationOffsetElevationToBaseline = (double[]) point.GetStationOffsetElevationToBaseline();

					// ApplyMarkPoints compares against this baseline XYZ, so it is computed with
					// the same conversion used for every calculated point.
					markPoint.BaselineXYZ = (double[]) point.SubassemblyBelongedTo.BaselineHookedTo.StationOffsetElevationToXYZ(markPoint.StationOffsetElevationToBaseline);

					this.markPoints.Add(markPoint);
				}
			}
		}

		/// <summary>
		/// Records itself as the current subassembly, copies the subassembly definition, and
		/// resolves the shared id of the baseline it hooks to. It then copies its origin and its
		/// calculated geometry. The hooked baseline must already be fingerprinted by the baseline
		/// or region extraction; otherwise the lookup returns -1 and an ExportException stops this
		/// corridor.
		/// </summary>
		private void Extract(ExportAppliedSubAssembly exportAppliedSubAsm, IAeccAppliedSubassembly appliedSubAsm)
		{
			this.currentExportAppliedSubAssembly = exportAppliedSubAsm;

			this.Extract(exportAppliedSubAsm.SubAssemblyDbEntity, appliedSubAsm.SubassemblyDbEntity);

			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			// Timing starts after the definition is copied, so ExtractionTimeMs leaves that step
			// out.
			sw.Start();

			int uniqueBl = this.GetUniqueFingerprint(null, appliedSubAsm.BaselineHookedTo);

			if (uniqueBl == -1)
			{
				throw new ExportException(Localizer.Get("ErrUniqueBaselineFailure"), ExportErrorReason.Gathering);
			}

			// Also checks that the id has a stored export baseline, since BaselineHookedTo is
			// taken from that table.
			if (!exportContainer.UniqueBaseBaselines.ContainsKey(uniqueBl))
			{
				throw new ExportException(Localizer.Get("ErrUniqueBaselineFailure"), ExportErrorReason.Gathering);
			}

			exportAppliedSubAsm.BaselineHookedToUniqueId = uniqueBl;
			exportAppliedSubAsm.BaselineHookedTo = exportContainer.UniqueBaseBaselines[uniqueBl] as ExportBaseBaseLine;

			// The origin is station, offset and elevation relative to the baseline, copied value
			// by value into the export object's own array.
			double[] origin = (double[]) appliedSubAsm.OriginStationOffsetElevationToBaseline;

			for (int i = 0; i < 3; i++)
			{
				exportAppliedSubAsm.OriginStationOffsetElevationToBaseline[i] = origin[i];
			}

			// Calculated stuff.
			if (Gio.ExtractCorridorEverything)
			{
				// Points and shapes are copied only when extracting everything; links are always
				// considered but must pass ExtractLink.
				int numPoints = appliedSubAsm.CalculatedPoints.Count;

				for (int i = 0; i < numPoints; i++)
				{
					ExportCalculatedPoint p = new ExportCalculatedPoint();

					IAeccCalculatedPoint point = appliedSubAsm.CalculatedPoints.Item(i);

					this.Extract(p, point);

					exportAppliedSubAsm.CalculatedPoints.Add(p);
				}

				int numShapes = appliedSubAsm.CalculatedShapes.Count;

				for (int i = 0; i < numShapes; i++)
				{
					ExportCalculatedShape s = new ExportCalculatedShape();

					IAeccCalculatedShape shape = appliedSubAsm.CalculatedShapes.Item(i);

					this.Extract(s, shape);

					exportAppliedSubAsm.CalculatedShapes.Add(s);
				}
			}

			// Links.
			int numLinks = appliedSubAsm.CalculatedLinks.Count;

			for (int i = 0; i < numLinks; i++)
			{
				ExportCalculatedLink l = new ExportCalculatedLink();

				IAeccCalculatedLink link = appliedSubAsm.CalculatedLinks.Item(i);

				// Only links carrying the top code are kept, or every link when extracting
				// everything.
				if (this.ExtractLink(link))
				{
					this.Extract(l, link);

					exportAppliedSubAsm.CalculatedLinks.Add(l);
				}
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportAppliedSubAsm.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Copies the header and generation settings. The .NET fields are filled only in .NET mode
		/// and the macro fields only in macro mode, and roadway points, links and shapes only when
		/// extracting everything.
		/// </summary>
		private void Extract(ExportSubAssembly exportSubAsm, IAeccSubassembly subAsm)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Subassembly data.
			exportSubAsm.CodeSetStyleName = subAsm.CodeSetStyleName;
			exportSubAsm.DefaultLoopInLayoutMode = subAsm.DefaultLoopInLayoutMode;
			exportSubAsm.DefaultLoopOffsetInLayoutMode = subAsm.DefaultLoopOffsetInLayoutMode;
			exportSubAsm.UseEmbeddedProject = subAsm.UseEmbeddedProject;
			exportSubAsm.GeometryGenerateMode = subAsm.GeometryGenerateMode.ToString();
			exportSubAsm.Material = subAsm.Material;

			// Header.
			exportSubAsm.Name = subAsm.DisplayName;

			exportSubAsm.ContentLocation = subAsm.ContentLocation;

			if (subAsm.GeometryGenerateMode == AeccSubassemblyGeometryGenerateMode.aeccSubassemblyDotNET)
			{
				exportSubAsm.DotNetAssemblyName = subAsm.DotNetAssemblyName;
				exportSubAsm.DotNetClassName = subAsm.DotNetClassName;
			}

			if (subAsm.GeometryGenerateMode == AeccSubassemblyGeometryGenerateMode.aeccSubassemblyMacro)
			{
				exportSubAsm.MacroName = subAsm.MacroName;
				exportSubAsm.MacroProject = subAsm.MacroProject;
			}

			// Import definition.
			if (Gio.ExtractCorridorEverything)
			{
				// Roadway points.
				int rPointCount = subAsm.Points.Count;

				for (int i = 0; i < rPointCount; i++)
				{
					ExportRoadwayPoint roadwayPoint = new ExportRoadwayPoint();

					IAeccRoadwayPoint point = subAsm.Points.Item(i);

					this.Extract(roadwayPoint, point);

					exportSubAsm.RoadwayPoints.Add(roadwayPoint);
				}

				// Roadway links.
				int rLinkCount = subAsm.Links.Count;

				for (int i = 0; i < rLinkCount; i++)
				{
					ExportRoadwayLink roadwayLink = new ExportRoadwayLink();

					IAeccRoadwayLink link = subAsm.Links.Item(i);

					this.Extract(roadwayLink, link);

					exportSubAsm.RoadwayLinks.Add(roadwayLink);
				}

				// Roadway shapes.
				int rShapeCount = subAsm.Shapes.Count;

				for (int i = 0; i < rShapeCount; i++)
				{
					ExportRoadwayShape roadwayShape = new ExportRoadwayShape();

					IAeccRoadwayShape shape = subAsm.Shapes.Item(i);

					this.Extract(roadwayShape, shape);

					exportSubAsm.RoadwayShapes.Add(roadwayShape);
				}
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportSubAsm.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Extracts every calculated point of the link, mark codes included, and trims each link
		/// code before storing it so that padded codes match later.
		/// </summary>
		private void Extract(ExportCalculatedLink exportLink, IAeccCalculatedLink link)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Data import.
			exportLink.SubAssemblyBelongedTo = this.currentExportAppliedSubAssembly;

			// The owning subassembly comes from currentExportAppliedSubAssembly, set by the
			// applied subassembly being extracted; links reached through its shapes get the same
			// owner.
			exportLink.DrawOverride = link.DrawOverride.ToString();

			// Corridor code.
			for (int i = 0; i < link.CorridorCodes.Count; i++)
			{
				exportLink.CorridorCodes.Add(link.CorridorCodes.Item(i).Trim());
			}

			// Calculated points.
			int calcPointCount = link.CalculatedPoints.Count;

			for (int j = 0; j < calcPointCount; j++)
			{
				ExportCalculatedPoint exportCalcPoint = new ExportCalculatedPoint();

				IAeccCalculatedPoint point = link.CalculatedPoints.Item(j);

				Extract(exportCalcPoint, point);

				exportLink.CalculatedPoints.Add(exportCalcPoint);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportLink.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Trims the codes and stores the position relative to both the subassembly and the
		/// baseline. The baseline-relative position is converted to XYZ through the baseline that
		/// the point's subassembly hooks to.
		/// </summary>
		private void Extract(ExportCalculatedPoint exportPoint, IAeccCalculatedPoint point)
		{
			// Corridor codes.
			for (int k = 0; k < point.CorridorCodes.Count; k++)
			{
				exportPoint.CorridorCodes.Add(point.CorridorCodes.Item(k).Trim());
			}

			// Position.
			exportPoint.StationOffsetElevationToSubassembly = (double[]) point.StationOffsetElevationToSubassembly;
			exportPoint.StationOffsetElevationToBaseline = (double[]) point.GetStationOffsetElevationToBaseline();
			exportPoint.BaselineXYZ = (double[]) point.SubassemblyBelongedTo.BaselineHookedTo.StationOffsetElevationToXYZ(exportPoint.StationOffsetElevationToBaseline);

			// Mark points.
			if (this.markPoints.Count != 0)
			{
				// ApplyMarkPoints needs BaselineXYZ, so it runs only after that is set.
				this.ApplyMarkPoints(exportPoint);
			}

			// Flags dependent information.
			if (Gio.ExtractCorridorEverything)
			{
				exportPoint.NormalToBaseline = (double[]) point.GetNormalToBaseline();
				exportPoint.NormalToSubassembly = (double[]) point.NormalToSubassembly;
				exportPoint.SubassemblyXYZ = (double[]) point.SubassemblyBelongedTo.BaselineHookedTo.StationOffsetElevationToXYZ(
					exportPoint.StationOffsetElevationToSubassembly);
			}
		}

		/// <summary>
		/// Appends the codes of every mark point whose baseline X and Y exactly equal this point's;
		/// elevation is ignored. Example: a mark at (100.0, 50.0, 12) adds its codes to a point at
		/// (100.0, 50.0, 10), but not to one at (100.0, 50.0001, 10).
		/// </summary>
		private void ApplyMarkPoints(ExportCalculatedPoint exportPoint)
		{
			double pX = exportPoint.BaselineXYZ[0];
			double pY = exportPoint.BaselineXYZ[1];

			for (int j = 0; j < this.markPoints.Count; j++)
			{
				double mX = this.markPoints[j].BaselineXYZ[0];
				double mY = this.markPoints[j].BaselineXYZ[1];

				if (mX == pX && mY == pY)
				{
					exportPoint.CorridorCodes.AddRange(this.markPoints[j].CorridorCodes);
				}
			}
		}

		/// <summary>
		/// Copies the area and the codes as returned, and extracts only the links that pass
		/// ExtractLink.
		/// </summary>
		private void Extract(ExportCalculatedShape exportShape, IAeccCalculatedShape shape)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Data import.
			exportShape.Area = shape.GetArea();

			// Corridor codes.
			for (int p = 0; p < shape.CorridorCodes.Count; p++)
			{
				exportShape.CorridorCodes.Add(shape.CorridorCodes.Item(p));
			}

			int linkCount = shape.CalculatedLinks.Count;

			for (int p = 0; p < linkCount; p++)
			{
				ExportCalculatedLink l = new ExportCalculatedLink();

				IAeccCalculatedLink link = shape.CalculatedLinks.Item(p);

				if (this.ExtractLink(link))
				{
					Extract(l, link);

					exportShape.CalculatedLinks.Add(l);
				}
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportShape.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Copies the link index, its trimmed roadway codes and every roadway point on it.
		/// </summary>
		private void Extract(ExportRoadwayLink exportLink, IAeccRoadwayLink link)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Data import.
			exportLink.Index = link.Index;

			for (int i = 0; i < link.RoadwayCodes.Count; i++)
			{
				exportLink.RoadwayCodes.Add(link.RoadwayCodes.Item(i).Trim());
			}

			// Points.
			int rPointCount = link.Points.Count;

			for (int i = 0; i < rPointCount; i++)
			{
				ExportRoadwayPoint roadwayPoint = new ExportRoadwayPoint();

				IAeccRoadwayPoint point = link.Points.Item(i);

				this.Extract(roadwayPoint, point);

				exportLink.RoadwayPoints.Add(roadwayPoint);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportLink.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Stores station, offset and elevation in slots 0, 1 and 2 and trims each roadway code.
		/// </summary>
		private void Extract(ExportRoadwayPoint exportPoint, IAeccRoadwayPoint point)
		{
			exportPoint.StationOffsetElevation[0] = point.Station;
			exportPoint.StationOffsetElevation[1] = point.Offset;
			exportPoint.StationOffsetElevation[2] = point.Elevation;

			exportPoint.IsLoopPoint = point.IsLoopPoint;
			exportPoint.Index = point.Index;

			// Corridor code.
			for (int j = 0; j < point.RoadwayCodes.Count; j++)
			{
				exportPoint.RoadwayCodes.Add(point.RoadwayCodes.Item(j).Trim());
			}
		}

		/// <summary>
		/// Copies the shape index and trimmed codes, then every link of the shape without any code
		/// filter.
		/// </summary>
		private void Extract(ExportRoadwayShape exportShape, IAeccRoadwayShape shape)
		{
			// Used for stat stuff.
			Stopwatch sw = new Stopwatch();
			sw.Start();

			// Data import.
			exportShape.Index = shape.Index;

			for (int p = 0; p < shape.RoadwayCodes.Count; p++)
			{
				exportShape.RoadwayCodes.Add(shape.RoadwayCodes.Item(p).Trim());
			}

			int linkCount = shape.Links.Count;

			for (int p = 0; p < linkCount; p++)
			{
				ExportRoadwayLink l = new ExportRoadwayLink();

				IAeccRoadwayLink link = shape.Links.Item(p);

				this.Extract(l, link);

				exportShape.RoadwayLinks.Add(l);
			}

			// Finish stats.
			sw.Stop();
			long msTime = sw.ElapsedMilliseconds;

			// SetParent stats.
			exportShape.ExtractionTimeMs = msTime;
		}

		/// <summary>
		/// Keeps every link when extracting everything. Otherwise a link is kept only if one of its
		/// trimmed codes equals the top corridor code, ignoring case. Example: codes " top " and
		/// "Datum" become TOP and DATUM, so a top code of Top matches; a link with no codes is
		/// dropped.
		/// </summary>
		private bool ExtractLink(IAeccCalculatedLink link)
		{
			// Always extract if everything should be extracted.
			if (Gio.ExtractCorridorEverything)
			{
				return true;
			}
			
			int count = link.CorridorCodes.Count;

			// Return false if there are no corridor codes.
			if (count == 0)
			{
				return false;
			}

			// Filter by the code.
			Hashtable codes = new Hashtable(count);

			for (int j = 0; j < count; j++)
			{
				codes[link.CorridorCodes.Item(j).Trim().ToUpperInvariant()] = true;
			}

			string topCode = this.exportOptions.TopCorridorCode.ToUpperInvariant();

			if (codes.ContainsKey(topCode))
			{
				// Found the top code member.
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Same pattern as the corridor wrapper, except that every failure in the site extraction
		/// is caught, logged as MSGFailedToCreateData, and leaves IsExported false.
		/// </summary>
		private void Extract(ExportOptions options, ExportSite elm)
		{
			// Access the COM object.
			IAeccSite site = this.FindElement(elm);

			if (site == null)
			{
				elm.ErrorCondition = Localizer.Get("MSGUnableToFind");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			// Add the write log event.
			this.LogEvent(Localizer.Get("MSGExportingSite"), elm.Name, ImageEventWrite);

			this.statusLabel.Text = Localizer.Get("MSGExporting") + elm.Name;

			Application.DoEvents();

			// Extract to export objects.
			try
			{
				this.Extract(options, elm, site);
			}
			catch
			{
				elm.ErrorCondition = Localizer.Get("MSGFailedToCreateData");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			// Finalize.
			elm.IsExported = true;
		}

		/// <summary>
		/// Turns each feature line of the site into a shape that carries a descriptive tag and one
		/// spline through all its points. The site container is added to the output only if it
		/// holds at least one element.
		/// </summary>
		private void Extract(ExportOptions options, ExportSite elm, IAeccSite site)
		{
			// Environment.
			VesperContainerCivil3DSite siteInfo = new VesperContainerCivil3DSite(site.Handle, site.Description, site.Layer, site.DisplayName);

			// Features.
			for (int i = 0; i < site.FeatureLines.Count; i++)
			{
				IAeccLandFeatureLine featureLine = site.FeatureLines.Item(i);

				VesperShape shape = new VesperShape();

				shape.Name = featureLine.DisplayName;

				// Tags.
				shape.AddElement(
					new VesperTagCivil3DLandFeatureLine(
						featureLine.Handle,
						featureLine.Description,
						featureLine.Layer,
						featureLine.DisplayName,
						site.DisplayName,
						site.Handle,
						featureLine.ElevationPointsCount,
						featureLine.PIPointsCount,
						featureLine.Length2D,
						featureLine.Length3D,
						featureLine.MaxElevation,
						featureLine.MiniElevation,
						featureLine.MaxGrade,
						featureLine.MiniGrade));

				// Extract. Note: Fully 3D points will be received anyway.
				double[] points = (double[]) featureLine.GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointAll);

				if (points != null)
				{
					// Three values per point, so 12 values give 4 points.
					int ptsCount = points.Length / 3;

					GeoVector3D[] rawPoints = new GeoVector3D[ptsCount];

					int p = 0;

					for (int k = 0; k < points.Length; k += 3)
					{
						rawPoints[p].X = points[k];
						rawPoints[p].Y = points[k + 1];
						rawPoints[p].Z = points[k + 2];

						p++;
					}

					VesperSpline spline = new VesperSpline();

					// Add the point flag if the first and last point are equal.
					if (rawPoints[0] == rawPoints[rawPoints.Length - 1])
					{
						// When the last point repeats the first, the spline is marked closed and
						// the repeat is dropped: 5 points whose last equals the first give a
						// closed spline of 4 knots.
						spline.IsClosed = true;
						ptsCount--;
					}

					// The shift is added only to the points that become knots.
					if (options.UseShift)
					{
						for (int k = 0; k < ptsCount; k++)
						{
							rawPoints[k].X += options.SceneShiftX;
							rawPoints[k].Y += options.SceneShiftY;
						}
					}

					for (int k = 0; k < ptsCount; k++)
					{
						spline.Knots.Add(new VesperSplineKnot(rawPoints[k]));
					}

					// A spline is kept only if it has at least two knots.
					if (spline.Knots.Count > 1)
					{
						shape.Splines.Add(spline);
					}
				}

				if (shape.Elements.Count > 0)
				{
					siteInfo.Elements.Add(shape);
				}
			}

			if (siteInfo.Elements.Count > 0)
			{
				this.vesperData.Elements.Add(siteInfo);
			}
		}

		/// <summary>
		/// Same pattern as the site wrapper: a missing group or any failure during extraction is
		/// logged, and IsExported stays false.
		/// </summary>
		private void Extract(ExportOptions options, ExportPointGroup elm)
		{
			IAeccPointGroup pointGroup = this.FindElement(elm);

			if (pointGroup == null)
			{
				elm.ErrorCondition = Localizer.Get("MSGUnableToFind");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			// Add the write log event.
			this.LogEvent(Localizer.Get("MSGExportingPointGroup"), elm.Name, ImageEventWrite);

			this.statusLabel.Text = Localizer.Get("MSGExporting") + elm.Name;

			Application.DoEvents();

			// Extract to export objects.
			try
			{
				this.Extract(options, elm, pointGroup);
			}
			catch
			{
				elm.ErrorCondition = Localizer.Get("MSGFailedToCreateData");

				// Add the warning log event.
				this.LogEvent(elm.ErrorCondition, elm.Name, ImageEventError);

				return;
			}

			// Finalize.
			elm.IsExported = true;
		}

		/// <summary>
		/// Looks up each point number of the group, skipping any that cannot be found, and stores
		/// its easting, northing, elevation, scaled rotation, name, raw description and number. X
		/// and Y are shifted when the shift is enabled, and the group is added only if it ends up
		/// with points.
		/// </summary>
		private void Extract(ExportOptions options, ExportPointGroup elm, IAeccPointGroup pointGroup)
		{
			VesperCivil3DPointGroup vesperPointGroup = new VesperCivil3DPointGroup(pointGroup.Name, pointGroup.Description, pointGroup.Handle);

			int[] points = pointGroup.Points as int[];

			if (points == null)
			{
				return;
			}

			for (int i = 0; i < points.Length; i++)
			{
				IAeccPoint point = null;

				try
				{
					point = Gio.RoadwayDoc.Points.Find(points[i]);
				}
				catch
				{
					// Continue.
					continue;
				}

				if (point != null)
				{
					// The rotation is multiplied by this fixed factor before it is stored.
					double rotation = 57.29577951308232 * point.Rotation;

					vesperPointGroup.Points.Add(new VesperCivil3DPoint(
						point.Easting,
						point.Northing,
						point.Elevation,
						rotation,
						point.Name,
						point.RawDescription,
						point.Number));
				}
			}

			// Shifting after collection touches only the points actually added, moving the first
			// two coordinates of each.
			if (options.UseShift)
			{
				for (int i = 0; i < vesperPointGroup.Points.Count; i++)
				{
					vesperPointGroup.Points[i].Point[0] += options.SceneShiftX;
					vesperPointGroup.Points[i].Point[1] += options.SceneShiftY;
				}
			}

			if (vesperPointGroup.Points.Count > 0)
			{
				this.vesperData.Elements.Add(vesperPointGroup);
			}
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// When disposing from code, disposes the designer's component container, which owns
			// the three image lists; the base class handles the rest.
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ExportForm));
			this.statusStrip = new System.Windows.Forms.StatusStrip();
			this.statusLabel = new System.Windows.Forms.ToolStripStatusLabel();
			this.progressBar = new System.Windows.Forms.ToolStripProgressBar();
			this.btnHelp = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnExport = new System.Windows.Forms.Button();
			this.pnlMain = new System.Windows.Forms.Panel();
			this.lvEvents = new System.Windows.Forms.ListView();
			this.chEventInfo = new System.Windows.Forms.ColumnHeader();
			this.chEventData = new System.Windows.Forms.ColumnHeader();
			this.ilEvents = new System.Windows.Forms.ImageList(this.components);
			this.gbSurfaceMaterialOptions = new System.Windows.Forms.GroupBox();
			this.btnSurfaceMaterialsEdit = new System.Windows.Forms.Button();
			this.lvSurfaceMaterialMasks = new System.Windows.Forms.ListView();
			this.chSurfaceMaterialMask = new System.Windows.Forms.ColumnHeader();
			this.chSurfaceMaterialID = new System.Windows.Forms.ColumnHeader();
			this.chSurfaceMaterialUTile = new System.Windows.Forms.ColumnHeader();
			this.chSurfaceMaterialVTile = new System.Windows.Forms.ColumnHeader();
			this.chSurfaceMaterialType = new System.Windows.Forms.ColumnHeader();
			this.btnSurfaceMaterialsLoad = new System.Windows.Forms.Button();
			this.lblLayerSurfaceMaterialMaskFile = new System.Windows.Forms.Label();
			this.gbCodeOptions = new System.Windows.Forms.GroupBox();
			this.labelTopCode = new System.Windows.Forms.Label();
			this.tbTopCorridorCode = new System.Windows.Forms.TextBox();
			this.tvSelector = new ObreRel.Civil3D.Export.ProspectorTreeView();
			this.ilSelector = new System.Windows.Forms.ImageList(this.components);
			this.ilCheckStates = new System.Windows.Forms.ImageList(this.components);
			this.statusStrip.SuspendLayout();
			this.pnlMain.SuspendLayout();
			this.gbSurfaceMaterialOptions.SuspendLayout();
			this.gbCodeOptions.SuspendLayout();
			this.SuspendLayout();
			// 
			// statusStrip
			// 
			this.statusStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.statusLabel,
            this.progressBar});
			this.statusStrip.Location = new System.Drawing.Point(0, 551);
			this.statusStrip.Name = "statusStrip";
			this.statusStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
			this.statusStrip.Size = new System.Drawing.Size(742, 22);
			this.statusStrip.TabIndex = 6;
			// 
			// statusLabel
			// 
			this.statusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
			this.statusLabel.Name = "statusLabel";
			this.statusLabel.Size = new System.Drawing.Size(473, 17);
			this.statusLabel.Spring = true;
			this.statusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// progressBar
			// 
			this.progressBar.AutoSize = false;
			this.progressBar.Name = "progressBar";
			this.progressBar.Size = new System.Drawing.Size(252, 16);
			this.progressBar.Step = 1;
			this.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
			// 
			// btnHelp
			// 
			this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnHelp.Location = new System.Drawing.Point(647, 525);
			this.btnHelp.Name = "btnHelp";
			this.btnHelp.Size = new System.Drawing.Size(80, 23);
			this.btnHelp.TabIndex = 12;
			this.btnHelp.Text = "Help";
			this.btnHelp.UseVisualStyleBackColor = true;
			this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(561, 525);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(80, 23);
			this.btnCancel.TabIndex = 11;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnExport
			// 
			this.btnExport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.btnExport.Location = new System.Drawing.Point(475, 525);
			this.btnExport.Name = "btnExport";
			this.btnExport.Size = new System.Drawing.Size(80, 23);
			this.btnExport.TabIndex = 10;
			this.btnExport.Text = "Export";
			this.btnExport.UseVisualStyleBackColor = true;
			this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
			// 
			// pnlMain
			// 
			this.pnlMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.pnlMain.Controls.Add(this.lvEvents);
			this.pnlMain.Controls.Add(this.gbSurfaceMaterialOptions);
			this.pnlMain.Controls.Add(this.gbCodeOptions);
			this.pnlMain.Controls.Add(this.tvSelector);
			this.pnlMain.Location = new System.Drawing.Point(0, 1);
			this.pnlMain.Name = "pnlMain";
			this.pnlMain.Size = new System.Drawing.Size(742, 518);
			this.pnlMain.TabIndex = 13;
			// 
			// lvEvents
			// 
			this.lvEvents.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lvEvents.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chEventInfo,
            this.chEventData});
			this.lvEvents.FullRowSelect = true;
			this.lvEvents.Location = new System.Drawing.Point(3, 473);
			this.lvEvents.Name = "lvEvents";
			this.lvEvents.Size = new System.Drawing.Size(736, 42);
			this.lvEvents.SmallImageList = this.ilEvents;
			this.lvEvents.TabIndex = 23;
			this.lvEvents.UseCompatibleStateImageBehavior = false;
			this.lvEvents.View = System.Windows.Forms.View.Details;
			this.lvEvents.SizeChanged += new System.EventHandler(this.lvEvents_SizeChanged);
			// 
			// chEventInfo
			// 
			this.chEventInfo.Text = "Event Details";
			this.chEventInfo.Width = 350;
			// 
			// chEventData
			// 
			this.chEventData.Text = "Object Information";
			this.chEventData.Width = 360;
			// 
			// ilEvents
			// 
			this.ilEvents.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilEvents.ImageStream")));
			this.ilEvents.TransparentColor = System.Drawing.Color.Transparent;
			this.ilEvents.Images.SetKeyName(0, "Event_Error.ico");
			this.ilEvents.Images.SetKeyName(1, "Event_Warning.ico");
			this.ilEvents.Images.SetKeyName(2, "Event_Info.ico");
			this.ilEvents.Images.SetKeyName(3, "Event_Write.ico");
			// 
			// gbSurfaceMaterialOptions
			// 
			this.gbSurfaceMaterialOptions.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.gbSurfaceMaterialOptions.Controls.Add(this.btnSurfaceMaterialsEdit);
			this.gbSurfaceMaterialOptions.Controls.Add(this.lvSurfaceMaterialMasks);
			this.gbSurfaceMaterialOptions.Controls.Add(this.btnSurfaceMaterialsLoad);
			this.gbSurfaceMaterialOptions.Controls.Add(this.lblLayerSurfaceMaterialMaskFile);
			this.gbSurfaceMaterialOptions.Location = new System.Drawing.Point(287, 56);
			this.gbSurfaceMaterialOptions.Name = "gbSurfaceMaterialOptions";
			this.gbSurfaceMaterialOptions.Size = new System.Drawing.Size(452, 411);
			this.gbSurfaceMaterialOptions.TabIndex = 22;
			this.gbSurfaceMaterialOptions.TabStop = false;
			this.gbSurfaceMaterialOptions.Text = "Material Options";
			// 
			// btnSurfaceMaterialsEdit
			// 
			this.btnSurfaceMaterialsEdit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnSurfaceMaterialsEdit.Location = new System.Drawing.Point(385, 20);
			this.btnSurfaceMaterialsEdit.Name = "btnSurfaceMaterialsEdit";
			this.btnSurfaceMaterialsEdit.Size = new System.Drawing.Size(60, 23);
			this.btnSurfaceMaterialsEdit.TabIndex = 17;
			this.btnSurfaceMaterialsEdit.Text = "Edit";
			this.btnSurfaceMaterialsEdit.UseVisualStyleBackColor = true;
			this.btnSurfaceMaterialsEdit.Click += new System.EventHandler(this.btnSurfaceMaterialsEdit_Click);
			// 
			// lvSurfaceMaterialMasks
			// 
			this.lvSurfaceMaterialMasks.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lvSurfaceMaterialMasks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chSurfaceMaterialMask,
            this.chSurfaceMaterialID,
            this.chSurfaceMaterialUTile,
            this.chSurfaceMaterialVTile,
            this.chSurfaceMaterialType});
			this.lvSurfaceMaterialMasks.FullRowSelect = true;
			this.lvSurfaceMaterialMasks.Location = new System.Drawing.Point(6, 49);
			this.lvSurfaceMaterialMasks.Name = "lvSurfaceMaterialMasks";
			this.lvSurfaceMaterialMasks.Size = new System.Drawing.Size(439, 356);
			this.lvSurfaceMaterialMasks.TabIndex = 16;
			this.lvSurfaceMaterialMasks.UseCompatibleStateImageBehavior = false;
			this.lvSurfaceMaterialMasks.View = System.Windows.Forms.View.Details;
			this.lvSurfaceMaterialMasks.SizeChanged += new System.EventHandler(this.lvSurfaceMaterialMasks_SizeChanged);
			// 
			// chSurfaceMaterialMask
			// 
			this.chSurfaceMaterialMask.Text = "Mask";
			this.chSurfaceMaterialMask.Width = 175;
			// 
			// chSurfaceMaterialID
			// 
			this.chSurfaceMaterialID.Text = "ID";
			this.chSurfaceMaterialID.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.chSurfaceMaterialID.Width = 30;
			// 
			// chSurfaceMaterialUTile
			// 
			this.chSurfaceMaterialUTile.Text = "U-Tile";
			this.chSurfaceMaterialUTile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.chSurfaceMaterialUTile.Width = 50;
			// 
			// chSurfaceMaterialVTile
			// 
			this.chSurfaceMaterialVTile.Text = "V-Tile";
			this.chSurfaceMaterialVTile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.chSurfaceMaterialVTile.Width = 50;
			// 
			// chSurfaceMaterialType
			// 
			this.chSurfaceMaterialType.Text = "Type";
			this.chSurfaceMaterialType.Width = 110;
			// 
			// btnSurfaceMaterialsLoad
			// 
			this.btnSurfaceMaterialsLoad.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btnSurfaceMaterialsLoad.Location = new System.Drawing.Point(319, 20);
			this.btnSurfaceMaterialsLoad.Name = "btnSurfaceMaterialsLoad";
			this.btnSurfaceMaterialsLoad.Size = new System.Drawing.Size(60, 23);
			this.btnSurfaceMaterialsLoad.TabIndex = 14;
			this.btnSurfaceMaterialsLoad.Text = "Load";
			this.btnSurfaceMaterialsLoad.UseVisualStyleBackColor = true;
			this.btnSurfaceMaterialsLoad.Click += new System.EventHandler(this.btnSurfaceMaterialsLoad_Click);
			// 
			// lblLayerSurfaceMaterialMaskFile
			// 
			this.lblLayerSurfaceMaterialMaskFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lblLayerSurfaceMaterialMaskFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblLayerSurfaceMaterialMaskFile.Location = new System.Drawing.Point(6, 20);
			this.lblLayerSurfaceMaterialMaskFile.Name = "lblLayerSurfaceMaterialMaskFile";
			this.lblLayerSurfaceMaterialMaskFile.Size = new System.Drawing.Size(307, 23);
			this.lblLayerSurfaceMaterialMaskFile.TabIndex = 13;
			this.lblLayerSurfaceMaterialMaskFile.Text = "C3DVSP3D.vspcfg";
			this.lblLayerSurfaceMaterialMaskFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// gbCodeOptions
			// 
			this.gbCodeOptions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.gbCodeOptions.Controls.Add(this.labelTopCode);
			this.gbCodeOptions.Controls.Add(this.tbTopCorridorCode);
			this.gbCodeOptions.Location = new System.Drawing.Point(287, 3);
			this.gbCodeOptions.Name = "gbCodeOptions";
			this.gbCodeOptions.Size = new System.Drawing.Size(452, 47);
			this.gbCodeOptions.TabIndex = 20;
			this.gbCodeOptions.TabStop = false;
			this.gbCodeOptions.Text = "Corridor Options";
			// 
			// labelTopCode
			// 
			this.labelTopCode.AutoSize = true;
			this.labelTopCode.Location = new System.Drawing.Point(8, 22);
			this.labelTopCode.Name = "labelTopCode";
			this.labelTopCode.Size = new System.Drawing.Size(86, 13);
			this.labelTopCode.TabIndex = 2;
			this.labelTopCode.Text = "Link Code Filter :";
			// 
			// tbTopCorridorCode
			// 
			this.tbTopCorridorCode.Location = new System.Drawing.Point(100, 19);
			this.tbTopCorridorCode.Name = "tbTopCorridorCode";
			this.tbTopCorridorCode.Size = new System.Drawing.Size(80, 20);
			this.tbTopCorridorCode.TabIndex = 0;
			this.tbTopCorridorCode.Text = "Top";
			// 
			// tvSelector
			// 
			this.tvSelector.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
			this.tvSelector.ImageIndex = 0;
			this.tvSelector.ImageList = this.ilSelector;
			this.tvSelector.ItemHeight = 18;
			this.tvSelector.Location = new System.Drawing.Point(3, 3);
			this.tvSelector.Name = "tvSelector";
			this.tvSelector.SelectedImageIndex = 0;
			this.tvSelector.Size = new System.Drawing.Size(278, 464);
			this.tvSelector.StateImageList = this.ilCheckStates;
			this.tvSelector.TabIndex = 6;
			// 
			// ilSelector
			// 
			this.ilSelector.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilSelector.ImageStream")));
			this.ilSelector.TransparentColor = System.Drawing.Color.Transparent;
			this.ilSelector.Images.SetKeyName(0, "Drawing.ico");
			this.ilSelector.Images.SetKeyName(1, "Surface.ico");
			this.ilSelector.Images.SetKeyName(2, "Corridor.ico");
			this.ilSelector.Images.SetKeyName(3, "CorridorOOD.ico");
			this.ilSelector.Images.SetKeyName(4, "Site.ico");
			this.ilSelector.Images.SetKeyName(5, "PointGroup.ico");
			// 
			// ilCheckStates
			// 
			this.ilCheckStates.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilCheckStates.ImageStream")));
			this.ilCheckStates.TransparentColor = System.Drawing.Color.Transparent;
			this.ilCheckStates.Images.SetKeyName(0, "Check_Checked.ico");
			this.ilCheckStates.Images.SetKeyName(1, "Check_Unchecked.ico");
			this.ilCheckStates.Images.SetKeyName(2, "Check_Intermediate.ico");
			// 
			// ExportForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(742, 573);
			this.Controls.Add(this.pnlMain);
			this.Controls.Add(this.btnHelp);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnExport);
			this.Controls.Add(this.statusStrip);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(750, 500);
			this.Name = "ExportForm";
			this.Text = "ExportForm";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ExportForm_FormClosing);
			this.Load += new System.EventHandler(this.ExportForm_Load);
			this.statusStrip.ResumeLayout(false);
			this.statusStrip.PerformLayout();
			this.pnlMain.ResumeLayout(false);
			this.gbSurfaceMaterialOptions.ResumeLayout(false);
			this.gbCodeOptions.ResumeLayout(false);
			this.gbCodeOptions.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}


		#endregion
	}
}
