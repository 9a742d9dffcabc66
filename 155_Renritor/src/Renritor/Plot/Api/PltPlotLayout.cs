#define DEBUG


using System;
using System.Collections.Generic;
using System.IO;
using System.Security;
using System.Security.Permissions;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Runtime;
using Renritor.Plot.Data;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;

namespace Renritor.Plot.Api
{

	/// <summary>
	/// This class represents RenriTor plot layouts.
	/// Instances of this class provide features to output plot definitions using a plotter.
	/// </summary>
	/// <remarks>
	/// This class does not provide a dispose function.. The AutoCAD layout used to store the
	/// settings can be opened and closed out of our control. Therefore, each instance represents
	/// a connection to the TB Plot AutoCAD layout and the function may open and close the
	/// AutoCAD layout, so modifications of one instance of this class will affect others.
	/// </remarks>
	public partial class PltPlotLayout
	{
		#region member variables

		private ObjectId m_LayoutId;
		private Layout m_Layout;
		private Document m_Document;
		
		private IPlotBase m_Plot;

		#endregion

		#region member methods

		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		private IList<Viewport> _ViewportsGetAll(Layout acLayout)
		{
			List<Viewport> viewports = new List<Viewport>();

			ObjectIdCollection objects = acLayout.GetViewports();
			TransactionManager transactionManager = m_Document.TransactionManager;
			foreach (ObjectId objectId in objects)
			{
				Viewport viewport =
					(Viewport) transactionManager.GetObject(objectId, OpenMode.ForRead);

				// skip paper space viewport
				if (1 == viewport.Number)
				{ continue; }

				viewports.Add(viewport);
			}

			return viewports;
		}


		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		private IDictionary<long, Viewport> _ViewportsGetAllWithCorrectXData(Layout acLayout)
		{
			Dictionary<long, Viewport> viewports = new Dictionary<long, Viewport>();

			foreach (Viewport viewport in _ViewportsGetAll(acLayout))
			{
				long fid;
				if (!_ViewportHasValidXData(viewport, out fid))
				{ continue; }

				// Dictionary.Add throws if two viewports pass the check with the same FID; the
				// handle check makes a duplicate only possible if two originals were written with
				// the same FID.
				viewports.Add(fid, viewport);
			}

			return viewports;
		}


		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		private Viewport _ViewportGet(Layout acLayout, long mapFID)
		{
			// The whole layout is scanned on every lookup; a missing or untagged viewport yields
			// null rather than an exception.
			IDictionary<long, Viewport> viewports = _ViewportsGetAllWithCorrectXData(acLayout);
			Viewport viewport;
			if (viewports.TryGetValue(mapFID, out viewport))
			{ return viewport; }
			else
			{ return null; }
		}


		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		private bool _ViewportHasValidXData(Viewport vp, out long fid)
		{
			// The out value is only meaningful when true is returned; callers must ignore it
			// otherwise.
			fid = int.MinValue;

			PltXDataReader reader = new PltXDataReader(vp);
			if (!reader.IsTbPlot)
			{ return false; }

			// The handle stored within the xdata must be the handle of the viewport
			// itself, otherwise the xdata was copied from another viewport

			long viewportHandle = 0;
			if (!reader.TryGetLong("ADSK_RENRITOR_PLOT_VIEWPORT", ref viewportHandle))
			{ return false; }
			// A tagged viewport whose stored handle differs from its own was copied with its
			// xdata, so it is not treated as a map viewport; this keeps each map FID tied to at
			// most one original viewport.
			if (vp.ObjectId.Handle.Value != viewportHandle)
			{ return false; }

			// The map FID is read only after the handle check, so a copied viewport never reports
			// a FID.
			if (!reader.TryGetLong("ADSK_RENRITOR_PLOT_VIEWPORT_MAP_FID", ref fid))
			{ return false; }

			return true;
		}


		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		private void _ViewportsDeleteAll(Layout acLayout)
		{
			foreach (Viewport viewport in _ViewportsGetAll(acLayout))
			{
				// Viewports are opened for read by the scan, so each needs write access before
				// Erase; this requires an open transaction.
				viewport.UpgradeOpen();
				viewport.Erase();
			}
		}


		/// <exception cref="PlotOutputFileAccessException">
		/// A <see cref="PlotOutputFileExistsException"/> exception is thrown if the
		/// specified plot output file name already exists and must not be overwritten.<br/>
		///
		/// A <see cref="PlotOutputFileAccessException"/> exception is thrown if security
		/// settings prevent the operation or if the current user has insufficient
		/// permission to write to the fileName file.
		/// </exception>
		///
		/// <exception cref="PlotDataInvalidException">
		/// If the specified plot output file name is not a valid plot output file name.
		/// </exception>
		private void _DeleteOutputFile(string fileName, bool overwriteOutputFile)
		{
			try
			{
				FileInfo fileInfo = new FileInfo(fileName);
				if (fileInfo.Exists)
				{
					if (overwriteOutputFile)
					{ fileInfo.Delete(); }
					else
					{ throw new PlotOutputFileExistsException(); }
				}
			}
			catch (SecurityException se)
			{ throw new PlotOutputFileAccessException(se); }
			catch (ArgumentException e)
			{ throw new PlotDataInvalidException(); }
			catch (UnauthorizedAccessException uae)
			{ throw new PlotOutputFileAccessException(uae); }
			catch (NotSupportedException nse)
			{ throw new PlotDataInvalidException(); }
			catch (PathTooLongException ptle)
			{ throw new PlotDataInvalidException(); }
			catch (IOException ioe)
			{ throw new PlotOutputFileAccessException(ioe); }
		}


		/// <exception cref="PlottingException">
		/// All exceptions of type <see cref="PlottingException"/> thrown
		/// are either caused by invalid settings or should not occur at all.
		/// </exception>
		private IDictionary<string, string>
			_GetParameters(IList<string> names)
		{
			Layout acLayout = null;
			string value = null;
			PltXDataReader reader = null;
			Dictionary<string, string> dictionary = null;

			TransactionManager transactionManager = m_Document.TransactionManager;

			acLayout = null;
			value = null;
			reader = null;
			dictionary = new Dictionary<string, string>();

			/*
			 * all read access to the AutoCAD layout are performed within a transaction
			 */

			try
			{
				acLayout =
					(Layout)transactionManager.GetObject(m_LayoutId, OpenMode.ForRead);

				/*
				 * read the extension dictionary of the AutoCAD layout
				 */

				ObjectId lExtDictId = acLayout.ExtensionDictionary;

				// does this layout really belong to TB?
				if (lExtDictId.IsNull)
				{ throw new PlotLayoutNotFoundException(); }


				DBDictionary acDict =
					transactionManager.GetObject(lExtDictId, OpenMode.ForRead) as DBDictionary;

				if (!acDict.Contains("ADSK_RENRITOR_PLOT_MAIN_LAYOUT"))
				{ throw new PlotLayoutNotFoundException(); }

				ObjectId xrecId = acDict.GetAt("ADSK_RENRITOR_PLOT_MAIN_LAYOUT");
				Xrecord xrecord =
					transactionManager.GetObject(xrecId, OpenMode.ForRead) as Xrecord;
				reader = new PltXDataReader(xrecord);

				if (!reader.IsTbPlot)
				{ throw new PlotLayoutNotFoundException(); }
			}
			catch (Autodesk.AutoCAD.Runtime.Exception)
			{ throw new PlotLayoutNotFoundException(); }

			for (int i = 0; i < names.Count; ++i)
			{
				// TryGetString leaves value unchanged when a name is missing, so a name read
				// earlier can carry its value over to a later missing name; value is reused across
				// iterations.
				reader.TryGetString(names[i], ref value);

				if (null != value)
				{
					dictionary.Add(names[i], value);
				}
			}

			return dictionary;
		}


		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		private Viewport _ViewportCreate(
			Layout acLayout, LayerTableRecord layerViewports, long mapFID,
			double widthMm, double heightMm, Point3d pts)
		{
			Viewport viewport;

			Database acDatabase = m_Document.Database;
			TransactionManager transactionManager = acDatabase.TransactionManager;

			/**********************************************************************
			 * create the AutoCAD plot viewport
			 */
			Viewport acViewport = new Viewport();
			try
			{
				acViewport.SetDatabaseDefaults(acDatabase);

				acViewport.Width = widthMm;
				acViewport.Height = heightMm;
				acViewport.CenterPoint = pts;

				ObjectId id = acDatabase.BlockTableId;

				transactionManager.GetObject(id, OpenMode.ForRead);

				ObjectId pId = acLayout.BlockTableRecordId;

				/*
				 * The viewport must be stored within the block table record
				 * of the layout, otherwise it won't be shown by AutoCAD
				 */
				BlockTableRecord acLPSpace =
					(BlockTableRecord)
					transactionManager.GetObject(pId, OpenMode.ForWrite);

				// AppendEntity must come before AddNewlyCreatedDBObject and before the handle is
				// read, since the object has no handle until it is in the database.
				ObjectId viewportId = acLPSpace.AppendEntity(acViewport);

				transactionManager.AddNewlyCreatedDBObject(acViewport, true);
				viewport = acViewport;
				// Ownership passed to the database, so the finally block must not dispose the
				// viewport; before this point a failure disposes the unattached viewport.
				acViewport = null;

				/*
				 * Associate the viewport with the provided layer
				 */
				ObjectId objectId = layerViewports.ObjectId;
				layerViewports = 
					(LayerTableRecord) transactionManager.GetObject(
						objectId, OpenMode.ForWrite);

				objectId = layerViewports.ObjectId;
				// The layer is opened for write because it is switched off below.
				viewport.LayerId = objectId;

				/*
				 * Ensure that the viewport is visible
				 */
				viewport.Visible = true;

				viewport.Locked = false;
				viewport.UcsFollowModeOn = false;

				viewport.UcsPerViewport = true;
				viewport.SetUcsToWorld();

				/*
				 * Store plot settings in the viewport xdata
				 */
				PltXDataWriter writer = new PltXDataWriter(viewport);
				long viewportHandle = viewportId.Handle.Value;
				writer.AddValue(
					"ADSK_RENRITOR_PLOT_VIEWPORT",
					viewportHandle);
				writer.AddValue(
					"ADSK_RENRITOR_PLOT_VIEWPORT_MAP_FID",
					mapFID);
				// The xdata stores the viewport's own handle so that later copies of this viewport
				// can be recognised and ignored.
				writer.WriteXDataStack();

				viewport.On = true;

				// The viewport layer is turned off so the viewport borders are not plotted; the
				// viewport itself stays on.
				layerViewports.IsOff = true;
			}
			finally
			{
				if (null != acViewport)
				{ acViewport.Dispose(); }
			}

			return viewport;
		}

		#endregion

		#region internal API

		/// <exception cref="ArgumentNullException">
		/// The plot, the document and the layout must not be null references
		/// </exception>
		internal PltPlotLayout(
			IPlotBase plot, Document document, Layout layout)
		{
			m_Layout   = layout;
			m_Document = document;

			m_Plot = plot;

			// Fields are assigned before the null checks, so a throwing constructor leaves no
			// usable instance anyway.
			if (null == plot)
			{ throw new ArgumentNullException("plot"); }

			if (null == document)
			{ throw new ArgumentNullException("document"); }

			if (null == layout)
			{ throw new ArgumentNullException("layout"); }

			// Only the ObjectId is used to reopen the layout later; the Layout object passed in
			// may be closed by AutoCAD at any time.
			m_LayoutId = layout.ObjectId;
		}


		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// If there is any problem with the AutoCAD API.
		/// </exception>
		internal Viewport
			FindViewportForMap(IPlotMap plotMap, Layout acLayout)
		{
			Viewport viewport = null;
			long fid = plotMap.Feature.FID;

			viewport = _ViewportGet(acLayout, fid);
			return viewport;
		}


		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		internal Viewport FindMainViewport(Layout acLayout)
		{
			// The main viewport is the one tagged with FID -1, so map features must never use -1
			// as their FID or they would be taken for the main viewport.
			Viewport viewport = _ViewportGet(acLayout, -1);
			return viewport;
		}


		/// <summary>
		/// Opens the TB Plot AutoCAD layout and asserts that it isn't open yet.
		/// </summary>
		/// <exception cref="PlottingException">
		/// If any problems occur, a particular exception is thrown
		/// depending on the cause of the exception.
		/// </exception>
		internal Layout OpenLayoutChecked(OpenMode openMode, bool throwIfNotFound)
		{
			return OpenLayoutCore(openMode, true, throwIfNotFound);
		}


		/// <summary>
		/// Opens the TB Plot AutoCAD layout; returns null if it could not be found.
		/// </summary>
		/// <exception cref="PlottingException">
		/// If any problems occur, a particular exception is thrown
		/// depending on the cause of the exception.
		/// </exception>
		internal Layout OpenLayoutOrNull(OpenMode openMode)
		{
			return OpenLayoutCore(openMode, true, false);
		}


		/// <summary>
		/// Revives the TB application plot AutoCAD layout.
		/// </summary>
		/// 
		/// <exception cref="PlottingException">
		/// If any problems occur, a particular exception is thrown
		/// depending on the cause of the exception.
		/// </exception>
		internal Layout
			OpenLayout(OpenMode openMode, bool throwIfNotFound)
		{
			return OpenLayoutCore(openMode, false, throwIfNotFound);
		}


		/// <exception cref="PlottingException">
		/// If any problems occur a particular exception is thrown
		/// depending on the cause of the exception.
		/// </exception>
		internal Layout OpenLayoutCore(OpenMode openMode,
							 bool lockDocument, bool throwIfNotFound)
		{
			Layout acLayout                        = null;
			string acLayoutName                    = null;

			LayoutManager layoutManager;

			Autodesk.AutoCAD.Runtime.Exception ex;

			TransactionManager transactionManager = m_Document.TransactionManager;

			ex                        = null;
			acLayoutName              = null;
			layoutManager             = null;

			if (lockDocument)
			{ PltDebugHelper.AssertNotOpen(m_Document.TransactionManager, m_LayoutId); }

			try
			{
				/*
				 * find out whether there is a layout assigned to TB
				 */
				acLayout =
					transactionManager.GetObject(m_LayoutId, openMode) as Layout;

				// The cast yields null when the id no longer refers to a layout; with
				// throwIfNotFound false the caller gets null instead of an exception.
				if (null == acLayout)
				{
					if (throwIfNotFound)
					{ throw new PlotLayoutNotFoundException(); }

					return null;
				}

				/*
				 * get the AutoCAD layout name
				 */
				acLayoutName = acLayout.LayoutName;

				// make the layout the current AutoCAD layout
				layoutManager = LayoutManager.Current;
				// Switching the current layout only when it differs avoids a needless layout
				// switch and regeneration.
				if (!layoutManager.CurrentLayout.Equals(acLayoutName))
				{ layoutManager.CurrentLayout = acLayoutName; }

				return acLayout;
			}
			catch (Autodesk.AutoCAD.Runtime.Exception e)
			{
				ex = e;

				// Only an erased layout counts as not found; every other AutoCAD error is rethrown
				// unchanged.
				if (ErrorStatus.WasErased != ex.ErrorStatus)
				{ throw; }

				if (throwIfNotFound)
				{ throw new PlotLayoutNotFoundException(); }
			}

			return null;
		}


		/// <exception cref="PlottingException">
		/// If any problems occur, a particular exception is thrown
		/// depending on the cause of the exception.
		/// </exception>
		internal void ApplyPlotSettings(
			Layout acLayout,
			bool refreshPlotters,
			double? plotMarginOffsetX,
			double? plotMarginOffsetY)
		{
			string plotterName, paperName;

			Autodesk.AutoCAD.Runtime.Exception ex      = null;

			PltAutoCadConnector connector =
				   PltAutoCadConnector.GetCurrent(m_Plot.Connection);

			// default document
			TransactionManager transactionManager = m_Document.TransactionManager;

			/*******************************************
			 * query plotter settings to use for plot
			 */
			plotterName = null;
			paperName = null;
			PltPlotter plotter = null;

			PltPaper paper = null;

			DBDictionary extensionDict = null;
			Xrecord settingsDict = null;
			PltXDataReader xdata = null;

			IPlotInfo plotInfo;

			try
			{
				ObjectId extDictId = acLayout.ExtensionDictionary;
				extensionDict =
					(DBDictionary)transactionManager.GetObject(extDictId, OpenMode.ForRead);
				ObjectId xrecId = extensionDict.GetAt("ADSK_RENRITOR_PLOT_MAIN_LAYOUT");
				settingsDict =
					(Xrecord)transactionManager.GetObject(xrecId, OpenMode.ForRead);

				xdata = new PltXDataReader(settingsDict);

				xdata.TryGetString("ADSK_RENRITOR_PLOT_PLOTTER", ref plotterName);
				xdata.TryGetString("ADSK_RENRITOR_PLOT_PAPER", ref paperName);

				/*
				 * if the layout doesn't store plotter and paper,
				 * the settings of the plot info are used
				 */
				if (string.IsNullOrEmpty(plotterName) || string.IsNullOrEmpty(paperName))
				{
					plotInfo = m_Plot.PlotInfo;

					plotterName = plotInfo.PlotterName;
					paperName   = plotInfo.PaperName;
				}

				if (string.IsNullOrEmpty(plotterName))
				{ throw new PlotterNotFoundException(m_Plot); }

				plotter = connector.GetPlotter(plotterName, refreshPlotters);

				if (null == plotter)
				{ throw new PlotterNotFoundException(plotterName); }

				if (!string.IsNullOrEmpty(paperName))
				{
					paper = plotter.GetPaper(paperName);
				}

				// A missing paper name also ends here, since paper stays null when no name is
				// given.
				if (null == paper)
				{ throw new PaperNotFoundException(); }

				/*
				 * write access on the layout, existing viewports are removed
				 */
				acLayout.UpgradeOpen();
				// All existing viewports are removed whenever settings are applied, so callers
				// must re-render viewports afterwards.
				_ViewportsDeleteAll(acLayout);

				PlotSettingsValidator validator = PlotSettingsValidator.Current;

				// The plot configuration is set first because rotation below depends on the paper
				// size it loads.
				validator.SetPlotConfigurationName(acLayout, plotterName, paperName);

				Point2d mainOrigin = new Point2d(0, 0);
				validator.SetPlotOrigin(acLayout, mainOrigin);

				validator.SetPlotType(acLayout, PlotType.Layout);
				validator.SetUseStandardScale(acLayout, true);
				validator.SetPlotPaperUnits(acLayout, PlotPaperUnit.Millimeters);

				validator.SetStdScaleType(acLayout, StdScaleType.StdScale1To1);

				bool isLandscape;
				bool isPaperWider;
				Point2d paperSize               = acLayout.PlotPaperSize;
				var paperSizeX                  = paperSize.X;
				var paperSizeY                  = paperSize.Y;
				var info                        = m_Plot.PlotInfo;
				isLandscape                     = info.IsLandscape;
				// Paper width is compared with height; for example a 297 x 210 sheet is wider, and
				// the rotation is then chosen from that and the landscape flag.
				isPaperWider                    = (paperSizeX > paperSizeY);

				PlotRotation rotation           = _FindPlotRotation(isLandscape, isPaperWider);
				validator.SetPlotRotation(acLayout, rotation);

				/*
				 * adjust the plot origin by the margin offsets,
				 * the plot info provides the default values
				 */
				bool adjustPlotMarginOffsetX = false;
				double adjustedPlotMarginOffsetX = 0;
				// A null argument falls back to the plot info value; an explicit NaN or infinite
				// value disables the offset on that axis without falling back.
				if (!plotMarginOffsetX.HasValue)
				{
					var paperMarginOffsetX   = info.PlotMarginOffsetX;
					if(paperMarginOffsetX.HasValue)
					{
						adjustPlotMarginOffsetX       = true;
						adjustedPlotMarginOffsetX     = paperMarginOffsetX.Value;
					}
				}
				else
				{
					var adjustOffsetX = plotMarginOffsetX.Value;
					if ((!double.IsNaN(adjustOffsetX)) &&
					    (!double.IsInfinity(adjustOffsetX))) {
						adjustPlotMarginOffsetX   = true;
						adjustedPlotMarginOffsetX = adjustOffsetX;
					}
				}

				bool adjustPlotMarginOffsetY = false;
				double adjustedPlotMarginOffsetY = 0;
				if (!plotMarginOffsetY.HasValue)
				{
					var paperMarginOffsetY  = info.PlotMarginOffsetY;
					if (paperMarginOffsetY.HasValue) {
						adjustPlotMarginOffsetY      = true;
						adjustedPlotMarginOffsetY    = paperMarginOffsetY.Value;
					}
				}
				else
				{
					var adjustOffsetY = plotMarginOffsetY.Value;
					if ((!double.IsNaN(adjustOffsetY)) &&
					    (!double.IsInfinity(adjustOffsetY))) {
						adjustPlotMarginOffsetY = true;
						adjustedPlotMarginOffsetY = adjustOffsetY;
					}
				}

				// The origin is reset to 0,0 above; it is only moved when at least one axis has an
				// offset, and the other axis then uses 0. For example X 5 with no Y gives origin
				// 5,0.
				if (adjustPlotMarginOffsetX || adjustPlotMarginOffsetY)
				{
					Point2d origin = new Point2d(
						adjustedPlotMarginOffsetX, adjustedPlotMarginOffsetY);
					validator.SetPlotOrigin(acLayout, origin);
				}
			}
			catch (Autodesk.AutoCAD.Runtime.Exception e)
			{
				ex = e;
				// An invalid input here is taken as an unknown plotter name.
				if (ErrorStatus.InvalidInput == ex.ErrorStatus)
				{
					if (string.IsNullOrEmpty(plotterName))
					{ throw new PlotterNotFoundException(m_Plot); }

					throw new PlotterNotFoundException(plotterName);
				}
				else if (ErrorStatus.NotApplicable == ex.ErrorStatus)
				{
					PltDebugHelper.AssertRuntimeException(ex);

					throw new PlotConfigurationInvalidException();
				}
				else if (
					(ErrorStatus.WasErased == ex.ErrorStatus) ||
					(ErrorStatus.KeyNotFound == ex.ErrorStatus))
				{ throw new PlotLayoutNotFoundException(); }
				else if (140 == (int) ex.ErrorStatus)
				{ throw new PlotViewportNotChangeableException(); }
				else
				{
					PltDebugHelper.AssertRuntimeException(ex);

					throw new PlotConfigurationInvalidException();
				}
			}
		}

		#endregion		// internals only

		#region properties

		/// <summary>
		/// The AutoCAD layout instance representing the TB Plot AutoCAD layout.
		/// </summary>
		internal Layout QuadatorLayout
		{
			get { return m_Layout; }
		}


		/// <summary>
		/// The AutoCAD document instance within which the TB Plot AutoCAD layout is stored.
		/// </summary>
		internal Document QuadatorDocument
		{
			get { return m_Document; }
		}

		#endregion

		#region member methods

		/// <exception cref="PlotterNotFoundException">
		/// If the plotter specified for the plot (its plot configuration file) could not be found.
		/// </exception>
		/// <exception cref="PaperNotFoundException">
		/// If the paper specified for the plot could not be found.
		/// </exception>
		/// <exception cref="PlotLayoutNotFoundException">
		/// If this plot layout (i.e. the associated AutoCAD layout) could not be found inside the specified document.
		/// </exception>
		/// <exception cref="PlotConfigurationInvalidException">
		/// If the plot configuration of this layout could not be configured.
		/// </exception>
		/// <exception cref="PlottingException">
		/// All exceptions of type <see cref="PlottingException"/> thrown are either caused by invalid settings or should not occur at all.
		/// </exception>
		///
		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		public void ResetPaper(bool refreshPlotters)
		{
			ResetPaper(refreshPlotters, null, null);
		}


		/// <exception cref="PlotterNotFoundException">
		/// If the plotter specified for the plot (its plot configuration file) could not be found.
		/// </exception>
		/// <exception cref="PaperNotFoundException">
		/// If the paper specified for the plot could not be found.
		/// </exception>
		/// <exception cref="PlotLayoutNotFoundException">
		/// If this plot layout (i.e. the associated AutoCAD layout) could not be found inside the specified document.
		/// </exception>
		/// <exception cref="PlotConfigurationInvalidException">
		/// If the plot configuration of this layout could not be configured.
		/// </exception>
		/// <exception cref="PlottingException">
		/// All exceptions of type <see cref="PlottingException"/> thrown are either caused by invalid settings or should not occur at all.
		/// </exception>
		///
		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		///
		/// <param name="plotMarginOffsetX">
		/// Specifies the plotter offset from the x-axis. You can use this value to minimize the margins on the left
		/// edge of the paper, since each plotter has a minimal plotable margin on the left.
		/// Passing null uses the offset defined within the plot info; NaN or infinite values are ignored.
		/// </param>
		/// <param name="plotMarginOffsetY">
		/// Specifies the plotter offset from the y-axis. You can use this value to minimize the margins on the top
		/// edge of the paper, since each plotter has a minimal plotable margin on the top.
		/// Passing null uses the offset defined within the plot info; NaN or infinite values are ignored.
		/// </param>
		public void ResetPaper(bool refreshPlotters,
							   double? plotMarginOffsetX,
							   double? plotMarginOffsetY)
		{
			// Checked before locking so a deleted layout gives a clear message; the layout is
			// opened again inside the transaction and can still be reported as missing there.
			if (!LayoutExists)
			{
				throw new PlotLayoutNotFoundException(
					"The TB Plot AutoCAD layout does not exist any more."
				);
			}

			using (new PltDocumentLocker(m_Document))
			{
				using (Transaction transaction =
						   m_Document.TransactionManager.StartTransaction())
				{
					Layout layout =
							  OpenLayoutChecked(OpenMode.ForRead, true);

					ApplyPlotSettings(
						layout, refreshPlotters,
						plotMarginOffsetX, plotMarginOffsetY
					);

					// The commit must come before switching to model space, so the new settings
					// are saved before the layout changes.
					transaction.Commit();

					_SwitchToModelDummy();
				}
			}
		}


		/// <exception cref="PlotterNotFoundException">
		/// If the plotter specified for the plot (its plot configuration file) could not be found.
		/// </exception>
		/// <exception cref="PaperNotFoundException">
		/// If the paper specified for the plot could not be found.
		/// </exception>
		/// <exception cref="PlotLayoutNotFoundException">
		/// If this plot layout (i.e. the associated AutoCAD layout) could not be found inside the specified document.
		/// </exception>
		/// <exception cref="PlotConfigurationInvalidException">
		/// If the plot configuration of this layout could not be configured.
		/// </exception>
		/// <exception cref="PlottingException">
		/// All exceptions of type <see cref="PlottingException"/> thrown are either caused by invalid settings or should not occur at all.
		/// </exception>
		///
		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		public void ResetPaper()
		{
			ResetPaper(null, null);
		}


		/// <exception cref="PlotterNotFoundException">
		/// If the plotter specified for the plot (its plot configuration file) could not be found.
		/// </exception>
		/// <exception cref="PaperNotFoundException">
		/// If the paper specified for the plot could not be found.
		/// </exception>
		/// <exception cref="PlotLayoutNotFoundException">
		/// If this plot layout (i.e. the associated AutoCAD layout) could not be found inside the specified document.
		/// </exception>
		/// <exception cref="PlotConfigurationInvalidException">
		/// If the plot configuration of this layout could not be configured.
		/// </exception>
		/// <exception cref="PlottingException">
		/// All exceptions of type <see cref="PlottingException"/> thrown are either caused by invalid settings or should not occur at all.
		/// </exception>
		///
		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		///
		/// <param name="plotMarginOffsetX">
		/// Specifies the plotter offset from the x-axis. You can use this value to minimize the margins on the left
		/// edge of the paper, since each plotter has a minimal plotable margin on the left.
		/// Passing null uses the offset defined within the plot info; NaN or infinite values are ignored.
		/// </param>
		/// <param name="plotMarginOffsetY">
		/// Specifies the plotter offset from the y-axis. You can use this value to minimize the margins on the top
		/// edge of the paper, since each plotter has a minimal plotable margin on the top.
		/// Passing null uses the offset defined within the plot info; NaN or infinite values are ignored.
		/// </param>
		public void ResetPaper(double? plotMarginOffsetX,
							   double? plotMarginOffsetY)
		{
			ResetPaper(false, plotMarginOffsetX, plotMarginOffsetY);
		}


		/// <param name="showProgressDialog">
		/// Indicates whether AutoCAD's plot progress dialog is to be shown when to send the plot for the current TB plot.
		/// </param>
		/// <param name="nbrCopies">The number of copies to plot</param>
		/// <returns>True, if the plot could be sent to a plotter, otherwise false</returns>
		///
		/// <exception cref="PlotExecutionNotPossibleException">
		/// If sending the plot to the plotter is not possible due to miscellaneous settings.
		/// Use the <see cref="P:Renritor.Plot.Api.PltPlotLayout.PlottingServiceAvailable"/>
		/// property to check whether plotting is possible before calling this function.
		/// </exception>
		///
		/// <exception cref="PlottingException">
		/// All exceptions of type <see cref="PlottingException"/> thrown are either caused by invalid settings or should not occur at all.
		/// </exception>
		///
		/// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
		/// This method will forward all AutoCAD exceptions that should not occur..
		/// </exception>
		public bool SendToPlotter(bool showProgressDialog, int nbrCopies)
		{
			return SendToPlotter(showProgressDialog, nbrCopies, true);
		}


		/// <summary>
		/// Indicates whether the AutoCAD layout of this plot still exists.
		/// </summary>
		public bool LayoutExists
		{
			get
			{
				Layout acLayout = null;
				
				bool exists;

				exists = false;

				using (new PltDocumentLocker(m_Document))
				{
					using (Transaction transaction =
							m_Document.Database.TransactionManager.StartTransaction())
					{
						acLayout         = OpenLayoutOrNull(OpenMode.ForRead);
						transaction.Commit();
						// Commit only ends the read transaction; the returned layout is not used
						// after it, only its null test.
						exists           = (null != acLayout);
					}
				}

				return exists;
			}
		}


		/// <summary>
		/// Indicates whether AutoCAD is currently not plotting, so that
		/// the TB plot can be sent to a plotter.
		/// </summary>
		public bool PlottingServiceAvailable
		{
			get
			{
				// Only the idle state counts as available; any other plot state means a plot is
				// running.
				bool  started        = PlotFactory.ProcessPlotState == ProcessPlotState.NotPlotting;
				return started;
			}
		}


		/// <summary>
		/// Gets all plot viewports that belong to this layout - including the main viewport
		/// that isn't bound to a map of the plot.
		/// </summary>
		public IEnumerable<PltPlotViewport> Viewports
		{
			get
			{
				List<PltPlotViewport> viewports     = new List<PltPlotViewport>();

				using (new PltDocumentLocker(m_Document))
				{
					using (Transaction transaction =
							m_Document.TransactionManager.StartTransaction())
					{
						Layout acLayout                    =
											  OpenLayoutChecked(OpenMode.ForRead, true);

						// The main viewport is listed first, then the map viewports in the order
						// of the plot's maps.
						Viewport acCoreViewport            = FindMainViewport(acLayout);

						if (null != acCoreViewport)
						{
							ObjectId handle            =
								acCoreViewport.ObjectId;

							viewports.Add(
								new PltPlotViewport(
									m_Plot, m_Document, acLayout, handle
								)
							);
						}

						IDictionary<long, Viewport> avpViews =
							_ViewportsGetAllWithCorrectXData(acLayout);

						Viewport acViewport;
						ObjectId acViewportId;

						foreach (IPlotMap plotMap in m_Plot.Maps)
						{
							acViewport   = null;
							// Maps without a valid tagged viewport on the sheet are skipped, so
							// the list can hold fewer entries than there are maps.
							if (!avpViews.TryGetValue(plotMap.Feature.FID, out acViewport))
							{ continue; }

							acViewportId = acViewport.ObjectId;
							viewports.Add(
								new PltPlotViewport(
									plotMap, m_Document, acLayout, acViewportId
								)
							);
						}

						/*
						 * the viewports must not have changed so an UPGRADE OPEN is not required..
						 */
						transaction.Commit();

						return viewports;
					}
				}
			}
		}


		/// <summary>
		/// No longer has any effect; use the PltPlotRenderer class instead.
		/// </summary>
		///
		/// <param name="createViewportIfNotExisting">
		/// Indicates whether viewports need to be created for maps that don't show it
		/// </param>
		[Obsolete("Will be removed in TB2011 - always use the PltPlotRenderer class to re-render an AutoCAD paper space layout", false)]
		public void ResetViewport(bool createViewportIfNotExisting)
		{
		}


		/// <summary>
		/// No longer has any effect; use the PltPlotRenderer class instead.
		/// </summary>
		///
		/// <param name="createViewportIfNotExisting">
		/// Indicates whether viewports need to be created for maps that don't show it
		/// </param>
		///
		/// <param name="plotMarginOffsetX">
		/// Specifies the plotter offset from the x-axis.
		/// </param>
		/// <param name="plotMarginOffsetY">
		/// Specifies the plotter offset from the y-axis.
		/// </param>
		[Obsolete("Will be removed in TB2011 - always use the PltPlotRenderer class to re-render an AutoCAD paper space layout", false)]
		public void ResetViewport(
			bool createViewportIfNotExisting,
			double? plotMarginOffsetX, double? plotMarginOffsetY)
		{
		}
		
		#endregion
	}
}
