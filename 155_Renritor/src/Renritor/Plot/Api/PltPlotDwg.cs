using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Renritor.Display.DisplayModelManagement;
using Renritor.Map.Gws;
using Renritor.Map.MapServices.MapEditorService;
using Renritor.Plot.Data;
using Renritor.Services;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;

namespace Renritor.Plot.Api
{
    using Exception = Autodesk.AutoCAD.Runtime.Exception;

	public partial class PltPlotDwg : IEquatable<PltPlotDwg>, IDisposable
	{
		private static string _gwsIdString;

		static PltPlotDwg()
		{
			// Assign the corresponding GwsIDString
			_gwsIdString = GwsUtils.Instance.GetGwsClassGuid(typeof (GwsInterface));
		}

		private IPlotBase _plotBase;
		private Document _document;
		private int _hashCode;
		private GwsInterface _gwsInterface;
		private bool _gwsInterfaceListening;
		private bool _isDisposed;

		/// <summary>Handles the GwsRegeneratingFeatures event of the _gwsInterface control.</summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="Renritor.Map.Gws.GwsReneratingFeaturesEventArgs"/> instance containing the event data.</param>
		private void OnGwsRegeneratingFeatures(GwsInterface sender, GwsRegeneratingFeaturesEventArgs e)
		{
		}

		/// <summary>Registers the Gws listener.</summary>
		private void BindGwsEvents(Document document)
		{
			IDictionary documentUserData;
			GwsInterface gwsInterface;
			IMapEditorService mapEditorService;

			// Unbind events, if necessary
			if (null != _document && _gwsInterfaceListening && null != _gwsInterface)
				_gwsInterface.GwsRegeneratingFeatures -= OnGwsRegeneratingFeatures;

			// Reset all values
			_document = document;
			_gwsInterface = null;
			_gwsInterfaceListening = false;

			// With no Gws class id from the static constructor, the instance never listens, and
			// _gwsInterface stays null.
			if (string.IsNullOrEmpty(_gwsIdString))
				return;

			documentUserData = document.UserData;

			if (!documentUserData.Contains(_gwsIdString))
			{
				// Map editor service must be available
				mapEditorService =
					ServiceRegistry.Instance.GetService(typeof (IMapEditorService)) as IMapEditorService;

				// Query if Renritor layers are included -> will initialize the GW service, if necessary
				if (null == mapEditorService)
					return;
				// Called only for its side effect of setting up the Gws service when the plot has
				// Renritor layers. The result is ignored, so the user data is checked again below.
				mapEditorService.HasRenritorLayers(_plotBase.Connection.Connection);

				// Check, if the Gws interface is now available
				if (!documentUserData.Contains(_gwsIdString))
					return;
			}

			gwsInterface = documentUserData[_gwsIdString] as GwsInterface;

			// The user data entry may hold an object of another type. In that case nothing is
			// bound.
			if (null == gwsInterface)
				return;

			// Bind events
			_gwsInterface = gwsInterface;
			_gwsInterface.GwsRegeneratingFeatures += OnGwsRegeneratingFeatures;
			_gwsInterfaceListening = true;
		}

		/// <summary>Writes the X data to the plot.</summary>
		/// <param name="openXRecord">The open XRecord.</param>
		/// <param name="openLayout">The open layout.</param>
		/// <param name="paper">The paper.</param>
		private void WriteXData(Xrecord openXRecord, Layout openLayout, PltPaper paper)
		{
			PltXDataWriter xDataWriter;
			PltXDataReader xDataReader;
			string plotter;
			string paperName;

			plotter = paperName = null;

			if (null == openXRecord)
				throw new ArgumentNullException("openXRecord");

			if (null == openLayout)
				throw new ArgumentNullException("openLayout");

			xDataWriter = new PltXDataWriter(openXRecord);

			// The layout is stored by its handle value rather than its ObjectId, because handles
			// persist with the drawing and ObjectIds do not.
			xDataWriter.AddValue("ADSK_RENRITOR_PLOT_MAIN_LAYOUT", openLayout.ObjectId.Handle.Value);
			xDataWriter.AddValue("ADSK_RENRITOR_PLOT_FID", _plotBase.Feature.FID);

			if (null != paper)
			{
				xDataWriter.AddValue("ADSK_RENRITOR_PLOT_PLOTTER", paper.Plotter.PlotterName);
				xDataWriter.AddValue("ADSK_RENRITOR_PLOT_PAPER", paper.PaperName);
			}
			else
			{
				// With no paper given, an existing plotter and paper pair is carried over only if
				// both are present and non-empty. Otherwise only the layout handle and FID are
				// written.
				xDataReader = new PltXDataReader(openXRecord);

				if (xDataReader.TryGetString("ADSK_RENRITOR_PLOT_PLOTTER", ref plotter)
				    &&
				    xDataReader.TryGetString("ADSK_RENRITOR_PLOT_PAPER", ref paperName)
				    && !string.IsNullOrEmpty(plotter) && !string.IsNullOrEmpty(paperName))
				{
					xDataWriter.AddValue("ADSK_RENRITOR_PLOT_PLOTTER", plotter);
					xDataWriter.AddValue("ADSK_RENRITOR_PLOT_PAPER", paperName);
				}
			}

			xDataWriter.WriteXDataStack();
		}

		internal PltPlotDwg(IPlotBase plotBase, Document existingDocument)
		{
			_plotBase = plotBase;
			_document = existingDocument;
			_gwsInterface = null;
			_gwsInterfaceListening = false;
			_isDisposed = false;

			if (null == plotBase)
				throw new ArgumentNullException("plotBase");

			if (null == existingDocument)
				throw new ArgumentNullException("existingDocument");

			// The hash is captured once from the document, so it stays the same after Dispose sets
			// _document to null.
			_hashCode = _document.GetHashCode();

			// Must run after _plotBase is set, because binding may use _plotBase.Connection to set
			// up the Gws service.
			BindGwsEvents(existingDocument);
		}

		~PltPlotDwg()
		{
			Dispose(false);
		}

		protected virtual void Dispose(bool disposing)
		{
			// The finalizer path does nothing. The event is unbound and the references are
			// released only by an explicit Dispose(). An undisposed instance stays subscribed to
			// the Gws interface for as long as that interface lives.
			if (!disposing)
			{
				return;
			}

			if (_isDisposed)
			{
				return;
			}

			// Unbind the events from the IDrawing interface
			if (_gwsInterfaceListening && null != _gwsInterface)
			{
				_gwsInterface.GwsRegeneratingFeatures -= OnGwsRegeneratingFeatures;
			}
			_gwsInterfaceListening = false;
            
			// Remove link to plot
			_plotBase = null;

			// Remove reference to the AutoCad document
			_document = null;

			// Remove the pointer to the GwsInterface
			_gwsInterface = null;

			_isDisposed = true;
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		public bool IsDisposed
		{
			get { return _isDisposed; }
		}

		public IPlotBase PlotBase
		{
			get { return _plotBase; }
		}

		public bool PlotUcsView
		{
			set
			{
				double ucsTwist;

				// The UCS and view are applied in model space.
				SwitchView(true);

                using (new PltDocumentLocker(QuadatorDocument, true, false))
                {
                    Editor quadatorEditor = QuadatorDocument.Editor;

                    ucsTwist = 0;

                    // Passing false resets the view to the world system: identity matrix and zero
                    // twist.
                    Matrix3d ucsMatrix = value ? Extensions.GetUcsMatrix(this, ref ucsTwist) : Matrix3d.Identity;

                    CoordinateSystem3d newCs = ucsMatrix.CoordinateSystem3d;
                    using (ViewTableRecord newViewTableRecord = quadatorEditor.GetCurrentView())
                    {
                        // The view is set to look from the top and twisted to match the UCS before
                        // the UCS itself is changed.
                        newViewTableRecord.SetViewDirection(OrthographicView.TopView);
                        if (value)
                        {
                            newViewTableRecord.ViewTwist = ucsTwist;
                        }
                        else
                        {
                            newViewTableRecord.ViewTwist = 0;
                        }
                        quadatorEditor.SetCurrentView(newViewTableRecord);
                    }

                    quadatorEditor.CurrentUserCoordinateSystem = ucsMatrix;
                }
			}
		}

		public Document QuadatorDocument
		{
			get { return _document; }
		}


		/// <summary>
		/// Set the view to the modelspace / paperspace
		/// </summary>
		/// <param name="toModelSpace">if set to <c>true</c> [to model space].</param>
		public void SwitchView(bool toModelSpace)
		{
			Database database;

			PltDocumentLocker documentLocker;
			PltPlotLayout plotLayout;
			Database acDatabase;
			TransactionManager transactionManager;
			Exception tableInitRunTimeException;

			LayoutManager layoutManager;

			tableInitRunTimeException = null;

			// Get the LayoutManager associated with the quadatorDocument.
			layoutManager = LayoutManager.Current;

			// Get the database associated with the quadatorDocument.
			acDatabase = QuadatorDocument.Database;
			transactionManager = null;

			using (documentLocker = new PltDocumentLocker(QuadatorDocument))
			{
				database = QuadatorDocument.Database;

				try
				{
					if (toModelSpace)
					{
						// TileMode is written only when it changes.
						if (!database.TileMode)
						{
							database.TileMode = true;
						}
						return;
					}

					// Create the plot layout if necessary

					plotLayout = GetPlotLayout(false, null);

					// A missing plot layout is reported as PlotLayoutNotFoundException. It is not
					// created here, because false is passed.
					if (null == plotLayout)
					{
						throw new PlotLayoutNotFoundException();
					}

					ObjectId layoutId = plotLayout.QuadatorLayout.ObjectId;

					// Start a transaction.
					transactionManager = acDatabase.TransactionManager;

					using (Transaction tr = transactionManager.StartTransaction())
					{
						Layout layout =
							(Layout) transactionManager.GetObject(layoutId, OpenMode.ForRead, false);

						// Get the name of the layout and set it current
						string layoutName = layout.LayoutName;
						// Only the layout name is needed. The layout becomes current after the
						// transaction that read it has been committed.
						tr.Commit();

						layoutManager.CurrentLayout = layoutName;
					}
					return;
				}
				catch (Exception tableInitException)
				{
					tableInitRunTimeException = tableInitException;
					PltDebugHelper.AssertRuntimeException(tableInitRunTimeException);

					throw new PlotViewportNotChangeableException();
				}
				catch (System.Exception)
				{
					throw;
				}
			}
		}

		public void FullRegen(bool regenInTileMode)
		{
			IEnumerator<PltPlotViewport> viewportEnumerator;

			PltPlotLayout plotLayout = null;

			viewportEnumerator = null;

			// Returns silently on a disposed instance or when no AutoCAD connector exists for the
			// plot connection.
			if (IsDisposed)
				return;

			if (!Application.DocumentManager.IsApplicationContext)
				throw new NotInApplicationContextException();

			PltAutoCadConnector quadatorConnector = PltAutoCadConnector.GetCurrent(PlotBase.Connection);

			if (null == quadatorConnector)
				return;

			quadatorConnector.ActiveDocument = QuadatorDocument;
        
			// The starting tile mode is remembered so the drawing can be returned to model space
			// at the end if it started there.
			bool isTileMode = QuadatorDocument.Database.TileMode;

			// Model space is regenerated if the caller asks for it or if the drawing is already in
			// model space.
			if (regenInTileMode || isTileMode)
			{
				SwitchView(true);
				QuadatorDocument.Editor.Regen();
			}

			plotLayout = GetPlotLayout(false, null);

			if (null != plotLayout)
			{
				SwitchView(false);

				// Iterate over all viewports
				viewportEnumerator = plotLayout.Viewports.GetEnumerator();

				try
				{
					// Each viewport is made active in turn so that the regen covers its contents.
					// This means one regen per viewport.
					while (viewportEnumerator.MoveNext())
					{
						PltPlotViewport viewport = viewportEnumerator.Current;
						viewport.ModelSpaceActive = true;
						QuadatorDocument.Editor.Regen();
					}
				}
				finally
				{
					if (viewportEnumerator != null)
					{
						viewportEnumerator.Dispose();
					}
				}

				// After the viewports, paper space is made active again and regenerated as a
				// whole.
				QuadatorDocument.Editor.SwitchToPaperSpace();
				QuadatorDocument.Editor.Regen();
			}

			if (isTileMode)
			{
				SwitchView(true);
			}
		}

		/// <summary>
		///   Gets a variable's value.
		/// </summary>
		/// <param name="variableName">Name of the variable</param>
		/// <param name="lockDocument">if set to <c>true</c> [lock document].</param>
		/// <returns>Value of the variable</returns>
		public object GetVariable(string variableName, bool lockDocument)
		{
			PltDocumentLocker documentLocker = null;

			try
			{
				// Locking is optional. The lock is released in finally even if reading the
				// variable throws.
				documentLocker = lockDocument ? new PltDocumentLocker(_document, false, false) : null;

				return Application.GetSystemVariable(variableName);
			}
			finally
			{
				if (null != documentLocker)
				{
					documentLocker.Dispose();
				}
			}
		}

		/// <summary>
		///   Sets a variable's value.
		/// </summary>
		/// <param name="variableName">Name of the variable.</param>
		/// <param name="newVariableValue">New value of the variable</param>
		/// <param name="lockDocument">if set to <c>true</c> [lock document].</param>
		public void SetVariable(string variableName, object newVariableValue, bool lockDocument)
		{
			PltDocumentLocker documentLocker = null;

			try
			{
				// Locking is optional. The lock is released in finally even if setting the
				// variable throws.
				documentLocker = lockDocument ? new PltDocumentLocker(_document, false, false) : null;

				Application.SetSystemVariable(variableName, newVariableValue);
			}
			finally
			{
				if (null != documentLocker)
				{
					documentLocker.Dispose();
				}
			}
		}

		#region Mandatory Implementation: IEquatable<PltPlotDwg>

		/// <summary>
		///   Hash-Code for determining equality of PltPlotDwg objects.
		/// </summary>
		/// <returns>
		///   The hash code
		/// </returns>
		public override int GetHashCode()
		{
			return _hashCode;
		}

		#endregion

		#region Overridden Methods

		/// <summary>
		///   Compare method for determining equality of PltPlotDwg objects.
		/// </summary>
		/// <param name="other">The PltPlotDwg object to compare this object with.</param>
		/// <returns>
		///   true, if the two PltPlotDwg objects refer to the same document
		/// </returns>
		public virtual bool Equals(PltPlotDwg other)
		{
			// Two wrappers are equal when they wrap the same document instance.
			return (null != other) && ((this == other) || (_document == other._document));
		}

		public override bool Equals(object other)
		{
			return Equals(other as PltPlotDwg);
		}

		#endregion

		#region Obsolete methods

		[Obsolete("Don't use - will be removed in TB2012", false)]
		public ICollection<string> AutoCadLayerNames
		{
			get
			{
				return new List<String>();
			}
		}

		[Obsolete("Don't use - will be removed in TB2012", false)]
		public IDisplayModel LastDisplayModel
		{
			get
			{
				return null;
			}
		}

		[Obsolete("Don't use - will be removed in TB2012. ", false)]
		public PltDwgViewType DwgViewType
		{
			set
			{
				// Do nothing
			}
		}

		[Obsolete("Don't use - will be removed in TB2012. Use the PltPlotRenderer class instead", false)]
		public void Refresh()
		{
			Refresh(false, true);
		}

		[Obsolete("Don't use - will be removed in TB2012. Use the PltPlotRenderer class instead", false)]
		public void Refresh(bool regenerateOnly)
		{
			Refresh(regenerateOnly, true);
		}

		[Obsolete("Don't use - will be removed in TB2012. Use the PltPlotRenderer class instead", false)]
		public void Refresh([MarshalAs(UnmanagedType.I1)] bool regenerateOnly, [MarshalAs(UnmanagedType.I1)] bool loadMainMapDisplayModel)
		{
			// Both flags are ignored. Every overload ends in the same refresh of the plot.
			_plotBase.Refresh();
		}

		[Obsolete("Don't use - will be removed in TB2012", false)]
		public void Clean()
		{
			// Do nothing
		}

		[Obsolete("Don't use - will be removed in TB2012. Catch any exceptions when rendering the plot",
			false)]
		public ICollection<System.Exception> DisplayModelExceptions
		{
			get
			{
				return new List<System.Exception>();
			}
		}

		[Obsolete("Don't use - will be removed in TB2012", false)]
		public void CleanExceptionStack()
		{
			// Do nothing
		}

		[Obsolete("Don't use - will be removed in TB2012", false)]
		public void PrepareForModelSpaceSwitch()
		{
			// Do nothing
		}

		[Obsolete("Don't use - will be removed in TB2012", false)]
		public void InitializeBlocks()
		{
			// Do nothing
		}

		#endregion
	}
}
