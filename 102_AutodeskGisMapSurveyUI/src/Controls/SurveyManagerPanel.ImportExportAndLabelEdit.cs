/*
 * Handles the survey panel's actions for opening and closing an SDF survey data store, importing a
 * LandXML file into the active engine, exporting a project to LandXML, renaming tree nodes and
 * showing menu tooltips in the status bar. Import and export both need an active engine and a data
 * store coordinate system. Both look up LandXML formats through IOEngine, run under a
 * ProgressIndicator bound to an IOCancelHandler, and wrap the write between StartBulkUpdates and
 * EndBulkUpdates. A rename passes through BeforeLabelEdit, which decides whether a node may be
 * edited, then AfterLabelEdit, which checks the name is unique, saves it and sets the node text
 * itself. The tooltip handlers share cmsStatusBarStatusState: HideApplicationStatusBarControls
 * records each pane's visibility and RestoreApplicationStatusBar reapplies and clears it, so each
 * hide must be followed by a restore before the next hide.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Text;

using Autodesk.Windows;

using OSGeo.MapGuide;

using ResourcesApi = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings;

using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.Querying;

using Autodesk.Gis.Map.Survey.UI.Controls;
using Autodesk.Gis.Map.Survey.UI.Utils;

using static Autodesk.Gis.Map.Survey.UI.Utils.SvCoordSysUtils;

using QuadatorApplication = Autodesk.AutoCAD.ApplicationServices.Application;
using DialogResult=System.Windows.Forms.DialogResult;

using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Gis.Map.DataConnect.UI;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
	/// <summary>
	/// Summary description for SurveyManagerPanel.
	/// </summary>
	public partial class SurveyManagerPanel : System.Windows.Forms.UserControl
	{
		#region Import Export SurveyDS

        /// <summary>
        /// Opens an SDF file picked in a file dialog as a new SurveyEngine, makes it the active
        /// engine and adds it to surveyIo. Failures are reported through DataConnectUtils rather
        /// than rethrown. The progress indicator is ended on both the success path and in the
        /// catch.
        /// </summary>
        private void tsmConnectToSvDs_Click(object sender, EventArgs e)
        {
            using (Autodesk.Gis.Map.Shared.Controls.OpenFileDetailDialog dialog = new Autodesk.Gis.Map.Shared.Controls.OpenFileDetailDialog())
            {
                dialog.Filter = ResourcesApi.GetString("OpenSdfFilter");
                dialog.Title = ResourcesApi.GetString("ConnectToSdf");
                dialog.Icon = Icons.MapIcon;
                dialog.ShowReadOnly = false;
                dialog.RestoreDirectory = true;

                // Only an OK result goes on; cancelling the file dialog leaves the active engine
                // and surveyIo unchanged.
                if ( DialogResult.OK == dialog.ShowDialog(this))
                {                    
                    Autodesk.Gis.Map.UI.ProgressIndicator progressIndicator = new Autodesk.Gis.Map.UI.ProgressIndicator();
                    try
                    {
                        progressIndicator.Start(ResourcesApi.GetString("ConnectDataStoreTitle"),
                                                ResourcesApi.GetString("ConnectDataStoreMessage"), 1);

                        // Before instancing the engine, remove our events handlers
                        // for new surveyengines creation, to prevent a second instance
                        // of an engine when schema upgrade happens during connection.
                        SurveyEngine.NewSurveyEngineAdded -= new NewSurveyEngineAddedHandler(SurveyEngine_NewSurveyEngineAdded);

                        // The engine stays null if the constructor throws. The finally still
                        // re-adds the handler, and the exception then reaches the outer catch, so
                        // the block that installs the engine is skipped.
                        SurveyEngine engine = null;
                        try
                        {
                            engine = new SurveyEngine(dialog.FileName);
                        }
                        finally
                        {
                            // Restore our events handlers 
                            SurveyEngine.NewSurveyEngineAdded += new NewSurveyEngineAddedHandler(SurveyEngine_NewSurveyEngineAdded);
                        }

                        if (engine != null)
                        {
                            // Instance our own engine, and let the static created
                            // by the event handler die!
                            this.ActiveSurveyEngine = engine;
                            // The steps run in this order: ActiveSurveyEngine is assigned, then
                            // its events are hooked, then it joins surveyIo, then the UI and the
                            // data store combo are refreshed.
                            this.HookUpTheEngineEvents();

                            // Add to the active sviosetups' list
                            this.surveyIo.Add(engine);

                            // Refresh the Survey UI
                            this.RefreshUIElement();

                            // Refresh the Data Stores to point to the last active Survey engine
                            this.RefreshDataStoresCombo();
                        }

                        // Setting the reference to null marks the indicator as ended; the catch
                        // checks this before calling End.
                        if (progressIndicator != null)
                            progressIndicator.End();

                        progressIndicator = null;
                    }
                    catch (Exception ex)
                    {
                        if (progressIndicator != null)
                            progressIndicator.End();
                        progressIndicator = null;

                        // Both the exception detail and a localized summary line are pushed, so
                        // the user sees a readable message as well as the cause.
                        DataConnectUtils.PushErrorException(ex);
                        DataConnectUtils.PushError(ResourcesApi.GetString("ExcTxtErrorConnctToDs"));
                    }
                }
            }
        }

        /// <summary>
        /// Returns at once when no engine is active. Otherwise it removes this panel's
        /// TerminatedEvent handler, cancels any running command and calls Disconnect.
        /// ActiveSurveyEngine itself is not cleared here.
        /// </summary>
        private void tsmDisconnectSvDs_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.ActiveSurveyEngine == null)
                    return;

                // The handler is removed before Disconnect, so activeEngine_TerminatedEvent does
                // not run for anything the engine raises while disconnecting.
                this.ActiveSurveyEngine.TerminatedEvent -= new TerminatedEventHandler(activeEngine_TerminatedEvent);
                QuadatorSurveyCommands.CancelCurrentQuadatorCommand();
                this.ActiveSurveyEngine.Disconnect();
            }
            catch (Exception ex)
            {
                DataConnectUtils.PushErrorException(ex);
            }
        }

        /// <summary>
        /// Imports a LandXML file in these steps: make sure an engine is active, offering to open
        /// or create a data store if none is; read the data store coordinate system; find the
        /// single LandXML import format; let the user pick a file and settle a coordinate
        /// conversion; then write the file into the engine under bulk updates.
        /// </summary>
        private void tsmImportLandXMLSvDs_Click(object sender, EventArgs e)
        {
            #region Validate engine, witness the change
            if (this.ActiveSurveyEngine == null)
            {
                // The task dialog offers two choices: result 1001 opens an existing SDF and 1002
                // creates a new one. Any other result falls through to the check below.
                TaskDialog dlg = TaskDialog.CreateFromFile(new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), "Survey.NewDataStore", null);

                dlg.WindowIcon = Icons.MapIcon;
                dlg.CustomMainIcon = AcMapSurvey.Properties.Resources.question_mark;
                
                switch (dlg.Show(this))
	            {
                    case 1001: // Open an existing SDF file
                        tsmConnectToSvDs_Click(sender, e);
                        break;

                    case 1002: // Create a new SDF file
                        tsmNewSvDs_Click(sender, e);
                        break;
	            }
            }
            #endregion

            // Checked again because the user may have dismissed the task dialog, or the open or
            // create handler may have failed, leaving no engine.
            if (this.ActiveSurveyEngine == null)
                return;

            // Coordinate System Issue: get from SDF, or outside?
            MgCoordinateSystem targetCoordSys = null;
            // DataStoreCoordSys is the target system for every imported coordinate. When it is
            // null the import stops without a message.
            if ((targetCoordSys = this.DataStoreCoordSys) == null)
                return;

			#region Verify we have a readable Import format currently installed
			ISvIoFormat[] ioFormats = null;

		    // Import needs exactly one registered LandXML import format. Both zero and more than
		    // one are reported as an invalid format, and the method returns.
		    if ( (ioFormats = IOEngine.ImportFormatsByKey("LandXML") ) == null || ioFormats.Length != 1)
			{
				DataConnectUtils.PushErrorException(new Exception(ResourcesApi.GetString("ExcInvalidImportFormat")));
				DataConnectUtils.PushError(ResourcesApi.GetString("ExcInvalidImportFormat"));

				return;
			}

            //in version WB1 LandXML is the only format 
            ISvIoFormat ioFormat = ioFormats[0];
            #endregion

			// Created early so cancelHandler can be bound to it; it is only started once a file
			// and converter have been settled.
			Autodesk.Gis.Map.UI.ProgressIndicator progressIndicator = new Autodesk.Gis.Map.UI.ProgressIndicator();
         
			IOCancelHandler cancelHandler = new IOCancelHandler(progressIndicator);

			// The dialog is not in a using block; the outer finally disposes it instead.
			Autodesk.Gis.Map.Shared.Controls.OpenFileDetailDialog dlgOpenFormat = new Autodesk.Gis.Map.Shared.Controls.OpenFileDetailDialog();

		    CoordUnitsConverter converter = null;

			try
			{
				dlgOpenFormat.FormatIndex = 0;
				// Tag carries the format list while the dialog is in use and is cleared once the
				// dialog work is over.
				dlgOpenFormat.Tag = ioFormats;
				dlgOpenFormat.EnablePreviewPanel = true;
				dlgOpenFormat.Icon = Icons.MapIcon;

				dlgOpenFormat.Filter = SvImportExportEngine.BuildFormatString(ioFormats,true);
				dlgOpenFormat.Title = ResourcesApi.GetString("ImportLandXML");
				dlgOpenFormat.ShowReadOnly = false;
				dlgOpenFormat.RestoreDirectory = true;

				// The detail-panel handlers are attached before the first ShowDialog, so they
				// apply from the dialog's first showing.
				dlgOpenFormat.InitializePanelComponent += new Autodesk.Gis.Map.Shared.Controls.CommonFileDetailDialog.InitializePanelComponentEventHandler(pOpen_InitializePanelComponent);
				dlgOpenFormat.SelectionChanged += new Autodesk.Gis.Map.Shared.Controls.CommonFileDetailDialog.SelectionChangedEventHandler(pOpen_SelectionChanged);
				dlgOpenFormat.ValidateSelection += new Autodesk.Gis.Map.Shared.Controls.CommonFileDetailDialog.ValidateSelectionEventHandler(pOpen_ValidateSelection);

				try
				{
					DialogResult result = DialogResult.None;
			MgCoordinateSystem landXmlTargetCoordinateSystem = null;
					// Each pass shows the file dialog, and cancelling it breaks out with result
					// None. A pass ends with OK when a converter comes from the file's own
					// coordinate system or from the manual dialog. The loop repeats only when the
					// manual dialog returns Cancel. For example, a file whose system cannot be
					// transformed opens LandXmlCoordSys; Cancel there shows the file dialog again
					// so another file can be chosen.
					do
					{
						// Reset on each pass, so breaking out on a cancelled file dialog leaves
						// result None instead of the previous pass's Cancel.
						result = DialogResult.None;

						if (DialogResult.OK != dlgOpenFormat.ShowDialog(this))
							break;

						SvUnits units = null;
						SvCoordinateSystem coordinateSystem = null;

						//15.0 feature --retrieve file coordinate system
						if (ioFormat.SupportedMeasures != SvMeasureType.None)
						{
							// Units and coordinate system are read from the file only when the
							// format declares supported measures. Otherwise both stay null and the
							// units check below throws.
							this.ioEngine.GetFileMeasures(
								dlgOpenFormat.FileName,
								ioFormat,
								ref units,
								ref coordinateSystem);
						}
						
						// A file without units cannot be converted. The throw goes to the outer
						// catch, which reports it and ends the whole import.
						if (units == null)
							throw new Exception(ResourcesApi.GetString("ExcInvalidXMLSvUnitsNull"));

                        //End 15.0 feature
                        // LandXML does not have to contain a CoordinateSystemDefinition tag

                        if (coordinateSystem == null)
                            coordinateSystem = new SvCoordinateSystem();

						
						// A null result here, from an empty or unrecognised definition, skips the
						// automatic transform and leads to manual selection.
						landXmlTargetCoordinateSystem = SvCoordSysUtils.LandXmlToMentorCoordSys(coordinateSystem);

						if (landXmlTargetCoordinateSystem != null)
						{
							try
							{
								// Builds the transform from the file's system to the data store's
								// system. If this throws, both values are cleared so the manual
								// dialog runs instead of the import aborting.
								MgCoordinateSystemTransform xform = CoordinateSystemFactory.GetTransform(landXmlTargetCoordinateSystem, targetCoordSys);
								converter = new CoordUnitsConverter(xform);
								converter.ImportUnits = units;
                            }
							catch (Exception) 
							{
								//LandXML file has invalid coordinate system info, do manual selection
								landXmlTargetCoordinateSystem = null;
								converter = null;
							}
						}

						// Manual path: LandXmlCoordSys is shown with the file's system, units and
						// target. Its Converter is taken only on OK, and it is given the file's
						// units. The form is disposed in the finally even if ShowDialog throws.
						if (converter == null)
						{
							//10.3 state -- manual choice
							LandXmlCoordSys frmSelectCoordSys = new LandXmlCoordSys(
								coordinateSystem,
								units,
								targetCoordSys);

							try
							{
								result = frmSelectCoordSys.ShowDialog(this);
								if(result == DialogResult.OK)
								{
									converter = frmSelectCoordSys.Converter;
									converter.ImportUnits = units;
								}
							}
							finally
							{
								if (frmSelectCoordSys != null)
									frmSelectCoordSys.Dispose();
							}
						}
						else
						{
							// Automatic conversion worked, so the loop ends without asking the
							// user anything.
							result = DialogResult.OK;
						}
					}
                    while (result == DialogResult.Cancel);

					// Import runs only when the loop ended on OK with a converter. A cancelled
					// file dialog leaves result None and goes straight to cleanup.
					if ( (result == DialogResult.OK) && (converter != null))
					{
						progressIndicator.ShowCancel = true;
						
						progressIndicator.Start(ResourcesApi.GetString("ImportLandXmlTitle"), ResourcesApi.GetString("ImportLandXmlMessage"),1);
                        
						// The format gets the cancel handler tied to this indicator before Import
						// starts, so cancelling during the import goes through that handler.
						ioFormat.CancelHandler = cancelHandler;
						this.IOEngine.AccumulateExceptions = false;
						this.ActiveSurveyEngine.StartBulkUpdates();
                        // SvObjectWriter receives the converter, so coordinates are transformed as
                        // objects are written. The extended property is set before EndBulkUpdates
                        // closes the bulk update.
                        this.IOEngine.Import(new SvObjectWriter(this.ActiveSurveyEngine, converter), dlgOpenFormat.FileName, ioFormat);
                        
                        //Bug: 102096
                        this.ActiveSurveyEngine.SetExtendedProperty("ZoomToLayerEnabled", true);
						this.ActiveSurveyEngine.EndBulkUpdates();

						// The cancel handler is released before the indicator ends. The reference
						// is set to null so the shared cleanup below does not end the indicator
						// again.
						cancelHandler.ReleaseProgress();
						progressIndicator.End();
						progressIndicator = null;

						this.RefreshUIElement();
					}
				}
				catch(Exception ex)
				{
					// On failure the indicator is ended, bulk updates are closed, both error lines
					// are pushed and the UI is refreshed, as on success.
					progressIndicator.End();
					progressIndicator = null;
					this.ActiveSurveyEngine.EndBulkUpdates();

					DataConnectUtils.PushErrorException(ex);
					DataConnectUtils.PushError(ResourcesApi.GetString("ExcTxtErrorImportLandXml"));

					this.RefreshUIElement();
				}

				// Cleanup for every path: panel handlers are detached, Tag is cleared, the cancel
				// handler is released, and the indicator is ended only if it is still set.
				dlgOpenFormat.InitializePanelComponent -= new Autodesk.Gis.Map.Shared.Controls.CommonFileDetailDialog.InitializePanelComponentEventHandler(pOpen_InitializePanelComponent);
				dlgOpenFormat.SelectionChanged -= new Autodesk.Gis.Map.Shared.Controls.CommonFileDetailDialog.SelectionChangedEventHandler(pOpen_SelectionChanged);
				dlgOpenFormat.Tag = null;
				cancelHandler.ReleaseProgress();

				if (progressIndicator != null)
					progressIndicator.End();
			}
			finally
			{
				// Disposal happens here so the dialog is released even if an exception escapes the
				// inner catch.
				if(dlgOpenFormat != null)
					dlgOpenFormat.Dispose();
			}
		}

        #endregion Import Export

		/// <summary>
		/// Builds one command string: each engine in surveyIo adds its BuildMapCheckInCmdString
		/// text, and _MAPEDITSETAUTO comes last. With two engines, the string is two check-in
		/// fragments followed by _MAPEDITSETAUTO. The string is sent to the active document after
		/// the current command is cancelled.
		/// </summary>
		private void tsEdit_Click(object sender, EventArgs e)
		{
			StringBuilder EditString = new StringBuilder();

			foreach (SurveyEngine Io in this.surveyIo)
			{
				EditString.Append(Io.BuildMapCheckInCmdString());
			}

			// The trailing newline acts as Enter, so the command runs after the check-in text.
			EditString.Append("_MAPEDITSETAUTO\n");

			QuadatorSurveyCommands.CancelCurrentQuadatorCommand();

			// The flags activate the document, do not wrap up an inactive document, and do not
			// echo the command.
			QuadatorApplication.DocumentManager.MdiActiveDocument.SendStringToExecute(
				EditString.ToString(), true,false,false);
		}

		/// <summary>
		/// Opens the data grid only when a node is selected and an engine is active. If the node's
		/// Tag is not a SurveyTreeElement, the as cast passes null.
		/// </summary>
		private void tsTable_MouseDown(object sender, MouseEventArgs e)
		{
			TreeNode node = this.trSurvey.SelectedNode;

			if ((node != null) && (this.ActiveSurveyEngine != null))
				this.ShowDataGrid(node.Tag as SurveyTreeElement);
		}

		/// <summary>
		/// Works out the Tools menu item states each time, before the menu is shown. COGO input and
		/// inverse report need an engine in DirectUpdateMode. COGO options need only an engine. New
		/// project needs an engine whose data store is not read-only. The popup point is 2 px in
		/// from tsData's right edge and 15 px up from its bottom: a 200 by 40 strip gives (198,
		/// 25), shown against tsbOptions.
		/// </summary>
		private void tsTools_MouseDown(object sender, MouseEventArgs e)
		{
			// Any open instance is hidden first, then the menu is shown again with the new states.
			cmsTools.Hide();

			bool bEnableTo = (this.ActiveSurveyEngine != null);

			Point menuPopupPosition = new System.Drawing.Point((tsData.Size.Width - 2), (tsData.Size.Height - 15));

			// The inner null check only repeats what bEnableTo already guarantees.
			bool bEnableCogoInput = (bEnableTo && ((this.ActiveSurveyEngine != null ? 
                this.ActiveSurveyEngine.DirectUpdateMode : false)));

			//Mantis 19.0:1228, checkout issue 
			bool isReadOnlyDs = this.ActiveSurveyEngine != null 
				&& this.ActiveSurveyEngine.IsReadOnlySurveyDataStore();
			
            this.tsmCOGOInput.Enabled = bEnableCogoInput;
			this.tsmCOGOInverseReport.Enabled = bEnableCogoInput;
			this.tsmCOGOOptions.Enabled = bEnableTo;
			
            this.tsmNewProject.Enabled = (bEnableTo && !isReadOnlyDs);
			
            this.cmsTools.Show(this.tsbOptions, menuPopupPosition);
		}

        /// <summary>
        /// Errors from either call are pushed to DataConnectUtils rather than rethrown.
        /// </summary>
        private void tsmBulkCopy_Click(object sender, EventArgs e)
        {
            // make sure to cancel carried on commands before showing UI
            // this will prevent main map from the ghosting effect in map editor
            try
            {
                QuadatorSurveyCommands.CancelCurrentQuadatorCommand();
                AcMapRibbonWrapper.AcMapDMCommand cmdDm = new AcMapRibbonWrapper.AcMapDMCommand();
                cmdDm.Execute("ID_CMD_DM_BULKCOPY");

            }
            catch (Exception exc)
            {
                DataConnectUtils.PushErrorException(exc);
            }
        }

		/// <summary>
		/// Creates a project definition in the active engine, adds it under the tree's first root
		/// node, selects it and starts a label edit so the user can name it at once. That edit
		/// passes through the two label-edit handlers below. Returns without action when no engine
		/// is active or the tree is empty.
		/// </summary>
		private void tsmNewProject_Click(object sender, EventArgs e)
		{
			try
			{
				if (this.ActiveSurveyEngine == null)
					return;
				 
				TreeNode page = (this.trSurvey.Nodes.Count > 0 ) ? this.trSurvey.Nodes[0] : null;
				if (page == null)
					return;

                SurveyProject project = this.ActiveSurveyEngine.CreateNewProjectDefinition();

				TreeNode new_project = AddProjectToTree(page, project);
				if (new_project != null)
				{
					this.trSurvey.SelectedNode = new_project;				
						
						this.trSurvey.SelectedNode.BeginEdit();
				}

			}
			catch (System.Exception ex)
			{
				DataConnectUtils.PushErrorException(ex);
			}
		}

        /// <summary>
        /// Exports one project to LandXML. It needs an active engine, a data store coordinate
        /// system, at least one project and at least one LandXML export format. ExportUI collects
        /// the project, the output file and the version. The export format whose Name equals the
        /// project's VersionInfo is then used.
        /// </summary>
        private void tsmExportToLandXml_Click(object sender, EventArgs e)
        {
            if (this.ActiveSurveyEngine == null)
                return;

            MgCoordinateSystem transformTargetCoordinateSystem = this.DataStoreCoordSys;
            if (transformTargetCoordinateSystem == null)
                return;

            SurveyProjectCollection projects = this.ActiveSurveyEngine.ProjectList;
            if (projects.Count == 0)
            {
                DataConnectUtils.PushErrorException(new Exception(ResourcesApi.GetString("ExcInvalidExportNoDS")));
                DataConnectUtils.PushError(ResourcesApi.GetString("ExcTxtErrorExportData"));
                return;
            }

            ISvIoFormat[] ioFormats = null;
            // support any number of exporters we register declaritively versus hardcoded formats...
            if ((ioFormats = IOEngine.ExportFormatsByKey("LandXML")) == null || ioFormats.Length == 0)
            {
                DataConnectUtils.PushErrorException(new Exception(ResourcesApi.GetString("ExcInvalidExportFormat")));
                DataConnectUtils.PushError(ResourcesApi.GetString("ExcInvalidExportFormat"));

                return;
            }

            Autodesk.Gis.Map.UI.ProgressIndicator progressIndicator = new Autodesk.Gis.Map.UI.ProgressIndicator();
            IOCancelHandler cancelHandler = new IOCancelHandler(progressIndicator);

           try
            {                
                // ExportUI is disposed by the using block, including when the export throws.
                using (ExportUI frmOpenFormat = new ExportUI(ActiveSurveyEngine, IOEngine,transformTargetCoordinateSystem))
                {
                    ExportDescriptor overrides = null;

                    // Cancelling, or a dialog that returns no descriptor, skips the export. The
                    // shared cleanup at the end still releases the cancel handler.
                    if ( frmOpenFormat.ShowDialog(this) == DialogResult.OK && frmOpenFormat.ExportDescriptor != null)
                    {
                        overrides = frmOpenFormat.ExportDescriptor;

                        SurveyProject projInfo = frmOpenFormat.ExportedProjectInfo;
                        if (projInfo != null)
                        {
                            string strFormat = projInfo.VersionInfo;
                            ISvIoFormat ioFormat = null;

                            // locate the appropriate format in the collection to use for this operation (based on user output versions)
                            foreach (ISvIoFormat format in ioFormats)
                            {
                                if (format.Name == strFormat)
                                {
                                    ioFormat = format;
                                    break;
                                }
                            }

                            if (ioFormat == null)
                            {
                                // This early return skips the shared cleanup at the end of the
                                // method, so it releases the handler and ends the indicator
                                // itself.
                                cancelHandler.ReleaseProgress();
                                if (progressIndicator != null)
                                {
                                    progressIndicator.End();
                                    progressIndicator = null;
                                }

                                DataConnectUtils.PushErrorException(new Exception(ResourcesApi.GetString("ExcInvalidExportFormat")));
                                DataConnectUtils.PushError(ResourcesApi.GetString("ExcInvalidExportFormat"));
                                return;
                            }



                            // Get the One project to export, since we May 
                            // Add overrides to the project element that we're going to be exporting, as well
                            // each engine hidden coordinate system, and units, to be able to run 
                            // straight conversion (through the filtered SvObjectReader engine) the source 
                            // data as it's being output

                            SurveyProject project = this.ActiveSurveyEngine.Project((int)frmOpenFormat.ExportDescriptor.LandXmlId);
                            // Three overrides keyed by ObjectId are set up for SvObjectReader. The
                            // project's LandXmlDocument is replaced by the dialog's projInfo. The
                            // project's coordinate system and units are replaced by new objects
                            // from NewCoordinateSystem and NewUnits.
                            overrides.AddOverrideObject(SurveyObjectType.LandXmlDocument, project.ObjectId, projInfo);

                            SurveyCoordinateSystem coordSystem = project.CoordinateSystem;
                            overrides.AddOverrideObject(SurveyObjectType.CoordinateSystem, coordSystem.ObjectId, this.ActiveSurveyEngine.NewCoordinateSystem());

                            SurveyUnits unitsInfo = project.Units;
                            overrides.AddOverrideObject(SurveyObjectType.Units, unitsInfo.ObjectId, this.ActiveSurveyEngine.NewUnits());


                            progressIndicator.ShowCancel = true;
                            progressIndicator.Start(ResourcesApi.GetString("ExportLandXmlTitle"), ResourcesApi.GetString("ExportLandXmlMessage"), 1);

                            ioFormat.CancelHandler = cancelHandler;

                            // Export runs between StartBulkUpdates and EndBulkUpdates, as import
                            // does. The indicator is set to null after End so later checks skip
                            // it.
                            this.ActiveSurveyEngine.StartBulkUpdates();
                            this.IOEngine.Export(new SvObjectReader(this.ActiveSurveyEngine, project, overrides), projInfo.FileName, ioFormat);
                            this.ActiveSurveyEngine.EndBulkUpdates();

                            progressIndicator.End();
                            progressIndicator = null;
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                // On failure the indicator is ended if still set, bulk updates are closed and both
                // error lines are pushed.
                if (progressIndicator != null)
                {
                    progressIndicator.End();
                    progressIndicator = null;
                }

                this.ActiveSurveyEngine.EndBulkUpdates();

                DataConnectUtils.PushErrorException(ex);
                DataConnectUtils.PushError(ResourcesApi.GetString("ExcTxtErrorExportData"));
            }

            // Shared cleanup, reached after success, a cancelled dialog or a caught failure.
            cancelHandler.ReleaseProgress();

            if (progressIndicator != null)
            progressIndicator.End();
        }

        /// <summary>
        /// Allows editing only when an engine is active, the node's element is not a points
        /// element, its type is not NoneSelected and the node text is not blank. Every other case
        /// cancels the edit. tsTable's enabled state follows the selection on both paths.
        /// </summary>
        private void trSurvey_BeforeLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            TreeNode node = e.Node;
            if (node != null && this.ActiveSurveyEngine != null)
            {
                SurveyTreeElement element = node.Tag as SurveyTreeElement;
                if (!element.IsPointsElement && element.Type != SurveyObjectType.NoneSelected)
                {
                    if ((e.Node.Text != null) && (e.Node.Text.Trim().Length > 0))
                    {
                        this.tsTable.Enabled = (this.trSurvey.SelectedNode != null);
                        return;
                    }
                }
            }

            this.tsTable.Enabled = (this.trSurvey.SelectedNode != null);
            e.CancelEdit = true;
        }

        // Mantis 88008 and 88147
        // delete trailing & leading spaces, skip duplicate sibling labels, set new node text to 
        // what's actually set on the backing store
        private void trSurvey_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            // bCancelEdit starts true and turns false only after a successful save. Any path that
            // does not rename leaves the edit cancelled and the old text in place: an unchanged
            // name, a blank label, a points element, an unhandled type or an exception.
            TreeNode node = null;
            bool bCancelEdit = true;

            try
            {
                node = e.Node;
                if ((node != null || this.ActiveSurveyEngine != null) && e.Label != null && e.Label.Trim().Length > 0)
                {
                    // The label is trimmed before comparing and saving. For example, "  Site A "
                    // becomes "Site A"; if the name is already "Site A", nothing is saved and the
                    // edit is cancelled.
                    string label = e.Label.Trim();
                    SurveyTreeElement element = node.Tag as SurveyTreeElement;
                    if (!element.IsPointsElement)
                    {
                        switch (element.Type)
                        {
                            // Project names must be unique across the engine. A duplicate throws
                            // with the old text, new label and parent text in the message; the
                            // catch reports it and the edit stays cancelled.
                            case SurveyObjectType.LandXmlDocument:
                                SurveyProject project = element.BaseObject as SurveyProject;
                                if (project != null && project.Name != label)
                                {
                                    if (!this.ActiveSurveyEngine.IsUniqueProjectName(label))
                                        throw new Exception(string.Format(ResourcesApi.GetString("ExcDuplicatedSurveyNodeName"), node.Text, label, node.Parent.Text));

                                    project.Name = label;

                                    project.Save();

                                    bCancelEdit = false;
                                }
                                break;

                            // Survey names need only be unique within the parent project,
                            // identified by its ObjectId.
                            case SurveyObjectType.Survey:
                                Survey survey = element.BaseObject as Survey;
                                SurveyTreeElement parent = node.Parent.Tag as SurveyTreeElement;

                                if (survey != null && parent != null)
                                {
                                    project = parent.BaseObject as SurveyProject;
                                    if (project != null && survey.Name != label)
                                    {
                                        if (!this.ActiveSurveyEngine.IsUniqueSurveyName(label, project.ObjectId))
                                            throw new Exception(string.Format(ResourcesApi.GetString("ExcDuplicatedSurveyNodeName"), node.Text, label, node.Parent.Text));

                                        survey.Name = label;

                                        survey.Save();

                                        bCancelEdit = false;
                                    }
                                }
                                break;

                            // A point group's name is checked for uniqueness in whichever holds
                            // it, a project or a survey. Under any other parent type the edit
                            // stays cancelled.
                            case SurveyObjectType.PointGroup:
                                SurveyPointGroup group = element.BaseObject as SurveyPointGroup;
                                parent = node.Parent.Tag as SurveyTreeElement;

                                if (group != null && parent != null && group.Name != label)
                                {
                                    if (parent.Type == SurveyObjectType.LandXmlDocument)
                                    {
                                        project = parent.BaseObject as SurveyProject;
                                        if (project != null)
                                        {
                                            if (!this.ActiveSurveyEngine.IsUniquePointGroupNameInProject(label, project.ObjectId))
                                                throw new Exception(string.Format(ResourcesApi.GetString("ExcDuplicatedSurveyNodeName"), node.Text, label, node.Parent.Text));

                                            group.Name = label;

                                            group.Save();

                                            bCancelEdit = false;
                                        }
                                    }
                                    else if (parent.Type == SurveyObjectType.Survey)
                                    {
                                        survey = parent.BaseObject as Survey;
                                        if (survey != null)
                                        {
                                            if (!this.ActiveSurveyEngine.IsUniquePointGroupNameInSurvey(label, survey.ObjectId))
                                                throw new Exception(string.Format(ResourcesApi.GetString("ExcDuplicatedSurveyNodeName"), node.Text, label, node.Parent.Text));

                                            group.Name = label;

                                            group.Save();

                                            bCancelEdit = false;
                                        }
                                    }
                                }
                                break;
                            default:
                                break;
                        }
                    }
                }

                // Set here for the failure path; a successful rename replaces it below.
                e.CancelEdit = bCancelEdit;

            }
            catch (Exception ex)
            {
                e.CancelEdit = bCancelEdit;
                DataConnectUtils.PushErrorException(ex);
                DataConnectUtils.PushError(ResourcesApi.GetString("ExcTxtErrorRenameObject"));
            }

            if (!bCancelEdit)
            {
                // the node text is set here, so keep the tree from applying the raw label
                e.CancelEdit = true;
                // The node text is set to the trimmed label, not the raw one. The tree is then
                // reordered and the renamed node selected again.
                e.Node.Text = e.Label.Trim();
                this.RefreshOrderInTree();
                this.trSurvey.SelectedNode = e.Node;

                //Let SuveyPanl control processing KeyDown event
                this.ActiveControl = trSurvey;
                this.Focus();
            }

            // Keeps tsTable in step with the selection whether or not the rename succeeded.
            this.tsTable.Enabled = (this.trSurvey.SelectedNode != null);
        }


        #region [Summary] ShowApplicationStatusBarTooltipHelp

        /*************************************************************
         * Represent a method handling MouseEnter on toolsstrip items
         *************************************************************/
        private void tsmrRightContextMenu_MouseEnter(object sender, EventArgs e)
        {
            // The tooltip text is looked up in cmsRightClickTooltips by item. Non-empty text shows
            // it in the tooltip pane. Empty text, a non-item sender or a missing pane restores the
            // other panes and hides the tooltip pane.
            ToolStripItem item = sender as ToolStripItem;

            if (item != null && this.cmsRightClickToolTipPane != null)
            {
                string strToolTipText = this.cmsRightClickTooltips[item] as string;
                if (!string.IsNullOrEmpty(strToolTipText))
                {
                    // Other panes are hidden only when the tooltip pane is not yet showing. Moving
                    // between items then keeps the state recorded by the first hide instead of
                    // recording it again.
                    if (this.cmsRightClickToolTipPane.Visible == false)
                    {
                        // hide any other status bar controls
                        this.HideApplicationStatusBarControls();
                        this.cmsRightClickToolTipPane.Visible = true;
                    }
                    this.cmsRightClickToolTipPane.Text = strToolTipText;
                }
                else
                {
                    this.RestoreApplicationStatusBar();

                    // if there's no text set the pane visibility to false
                    this.cmsRightClickToolTipPane.Visible = false;
                }
            }
            else
            {
                this.RestoreApplicationStatusBar();

                // if there's no text set the pane visibility to false
                this.cmsRightClickToolTipPane.Visible = false;
            }
            QuadatorApplication.StatusBar.Update();
        }

        /*************************************************************
         * Represents a method restore app status bar
         *************************************************************/
        private void RestoreApplicationStatusBar()
        {
            // Panes recorded in the table get their saved "true" or "false" back; panes not in the
            // table are left alone. The table is then cleared so the next hide can record again.
            foreach (Autodesk.AutoCAD.Windows.Pane pane in QuadatorApplication.StatusBar.Panes)
            {
                if (this.cmsStatusBarStatusState[pane] != null)
                {
                    string strVisible = cmsStatusBarStatusState[pane] as string;
                    pane.Visible = (strVisible.Equals("true") ? true : false);
                }
            }

            QuadatorApplication.StatusBar.Update();

            // clear out the hashtable
            this.cmsStatusBarStatusState.Clear();
        }

        /*************************************************************
         * Represents a method to hide app status bar controls
         *************************************************************/
        private void HideApplicationStatusBarControls()
        {
            foreach (Autodesk.AutoCAD.Windows.Pane pane in QuadatorApplication.StatusBar.Panes)
            {
                // add the current visibility state for this particular control
                // which we'll restore in RestoreApplicationStatusBar
                this.cmsStatusBarStatusState.Add(pane, (pane.Visible ? "true" : "false"));

                pane.Visible = false;
            }

            QuadatorApplication.StatusBar.Update();
        }

        /*************************************************************
         * Represents a method handling MouseLeave on toolsstrip items
         *   only when Pane is showing
         *************************************************************/
        private void tsmrRightContextMenu_MouseLeave(object sender, EventArgs e)
        {
            // Leaving a single item only blanks the text. The pane stays up and the other panes
            // stay hidden; the full restore happens when the pointer leaves the whole menu.
            if (this.cmsRightClickToolTipPane != null && this.cmsRightClickToolTipPane.Visible)
            {
                this.cmsRightClickToolTipPane.Text = string.Empty;
                QuadatorApplication.StatusBar.Update();
            }
        }

        /*************************************************************
         * Represents a method handling MouseLeave on ContextMenuStrip
         *************************************************************/
        private void cmsRightClick_MouseLeave(object sender, EventArgs e)
        {
            // Runs only while the tooltip pane is showing, so panes are restored only after a hide
            // has recorded their state.
            if (this.cmsRightClickToolTipPane != null && this.cmsRightClickToolTipPane.Visible)
            {
                this.cmsRightClickToolTipPane.Text = string.Empty;

                this.cmsRightClickToolTipPane.Visible = false;

                this.RestoreApplicationStatusBar();

                QuadatorApplication.StatusBar.Update();
            }
        }

        #endregion 

    }
}
