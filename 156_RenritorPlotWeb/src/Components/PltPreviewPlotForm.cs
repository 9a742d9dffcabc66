/*
 * Shows a plot in a preview panel, either as an embedded DWF viewer or as a PNG image that the
 * browser fetches through web callbacks, and adds a toolbar for printing, picture download at
 * configured resolutions, and opening the plot feature's attribute dialog. The constructor creates
 * the web events first so their Guids exist when the viewers and client scripts are set up. The
 * viewer size is fitted to the paper's aspect ratio inside the panel and fitted again whenever the
 * browser reports a resize. The PNG callbacks render through the shared map interface at that size
 * or at a DPI-scaled paper size.
 */
using System;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.Collections.Generic;
using Renritor.Forms;
using Renritor.Plot.Web.Map;
using Renritor.Plot.Web.Properties;
using Renritor.Plot.Web.Components.PlotLibrary;
using Renritor.Plot.Web.Components.PlotLibrary.Command;
using Renritor.Forms.Events;
using Renritor.Forms.UserControls;
using Renritor.Forms.UserControls.ToolStripWeb;
using Renritor.Data;
using Renritor.Data.UnitSupport;
using Renritor.Plot.Data;
using Renritor.Graphic;
using Renritor.Plot.Web.DisplayModel;
using Renritor.Tools;

namespace Renritor.Plot.Web.Components
{
    using Exception = System.Exception; // System's, not the namespace Renritor.Exception
    public partial class PltPreviewPlotForm : DocumentForm
    {
        // preserve access for these dpi settings
        private const string PRESERVED_DPI = "150|300";
        /// <summary>
        /// Fallback DPI for missing or rejected DPI query values, the floor of the print DPI cap,
        /// and the DPI passed to the DWF viewport script.
        /// </summary>
        private const int DEFAULT_DPI = 96;
		private IPlot plot;
		private WebPlotMapInterface mapInterface;
		private PltPlotLibrary library;
		private PreviewType previewType;
        private WebCustomContentEvent webBinaryStreamEvent;
        private WebCustomContentEvent generatePrintPictureEvent;
	    /// <summary>
	    /// Recomputed by InitializePlotViewer; the PNG preview callback renders at this size and
	    /// the DWF viewer is sized to it.
	    /// </summary>
	    private System.Drawing.Size viewerSize;
    	private PltDWFViewerControl dwfViewer;
        private PltPNGViewerControl pngViewer;
        private WebEvent resizedWebEvent;
        private WebCustomContentEvent filterPlotLayersWebEvent;
        /// <summary>
        /// Paper outline rotated by the negative plot rotation about the insertion point; only its
        /// bounding box is used, as the width/height ratio for fitting the viewer.
        /// </summary>
        private Polygon plotCover;
	    
	    private DisplayModelSettings displayModelSettings;

	    public PltPreviewPlotForm(PltPlotLibrary library, IPlot plot)
			: this(library, plot, PreviewType.PNG) {}
		
		/// <summary>
		/// The web events are created before InitializeUI because the PNG viewer takes two of their
		/// Guids and the DWF viewport script embeds the layer-filter Guid.
		/// </summary>
		public PltPreviewPlotForm(PltPlotLibrary library, IPlot plot, PreviewType previewType)
			: base(library.Connection.Document)
		{
			this.plot = plot;
			this.library = library;
			this.previewType = previewType;

	        displayModelSettings = new DisplayModelSettings(base.Application);

		    webBinaryStreamEvent = new WebCustomContentEvent();
		    webBinaryStreamEvent.Execute += WebBinaryStreamEventExecute;

		    generatePrintPictureEvent = new WebCustomContentEvent();
		    generatePrintPictureEvent.Execute += GeneratePrintPictureEventExecute;

		    resizedWebEvent = new WebEvent();
		    resizedWebEvent.Execute += ResizedWebEventExecute;
		    // The client script reports the browser size back through this event as
		    // "width,height", handled by ResizedWebEventExecute.
		    base.Web.RegisterOnLoadJavaScript(String.Format("WebPlotObserveOnResizeEvent('{0}')", resizedWebEvent.Guid));

			filterPlotLayersWebEvent = new WebCustomContentEvent();
			filterPlotLayersWebEvent.Execute += FilterPlotLayersWebEventExecute;

			// In DWF mode this removes the layer filter that the client requested through
			// filterPlotLayersWebEvent.
			Confirmed += PltPreviewPlotFormConfirmed;
			
			// Must run before InitializeUI, which reads previewPanel's size and adds controls to
			// it.
			InitializeComponent();
			InitializeUI();
		}
		
		public PreviewType PreviewType {
			get { return previewType; }
		}
		
		#region Private methods
		
		private void InitializeUI() {
			previewPanelContainer.Web.Background = "#BFBFBF";
			previewPanel.Web.Background = "#BFBFBF";
			
			mapInterface = WebPlotMapInterface.Instance(Application);
			
			TBConnection connection = plot.Connection.Document.Connection;
			// Plot rotation is stored in the connection's angle unit and is converted to radians
			// for GeomUtils.Rotate.
			MeasuringUnit inapMeasuringUnit = connection.GetUnit(MeasuringUnitType.Angle);
			plotCover = plot.PaperCover;
			if (plot.Rotation != 0)
			{
			    double radians = Conversion.FromUnitToUnit(plot.Rotation, inapMeasuringUnit,
			                                               MeasuringUnit.RADIANs);
                plotCover = GeomUtils.Rotate(plot.InsertionPoint, plot.PaperCover, -radians);
			}
			InitializePlotViewer();
			CreateToolStrip();
		}

	    private void InitializePlotViewer() {
            // Starts from the panel size and shrinks one side so the viewer matches the paper
            // ratio. Example: panel 800x600 (ratio 1.333), cover 420x297 (ratio 1.414) gives
            // height (int)(800/1.414) = 565, so 800x565. A portrait cover 297x420 (ratio 0.707)
            // gives width (int)(600*0.707) = 424, so 424x600.
            viewerSize = previewPanel.Size;
            // is it portrait or landscape original plot?
            
            double ratio = plotCover.Bounds.Width / plotCover.Bounds.Height;
            // The cast avoids integer division of the two ints.
            double panelRatio = viewerSize.Width / (double)viewerSize.Height;

            if (ratio >= panelRatio)
            {
                // set height
                viewerSize.Height = (int)(viewerSize.Width / ratio);
        
            }
            else
            {
                // set width
                 viewerSize.Width = (int)(viewerSize.Height * ratio);
            }


            if (previewType == PreviewType.DWF)
            {
                InitialDWFViewer();
            }
            else
            {
                InitialPNGViewer();
            }
        }

        private void CreateToolStrip()
		{
		    // Runs after InitializePlotViewer, because in DWF mode the print button's click code
		    // embeds dwfViewer.Guid.
		    ToolStrip stripBar = new ToolStrip ();
            stripBar.Location = new System.Drawing.Point(16, 8);
		    stripBar.Size = new System.Drawing.Size(768, 20);
		    this.Controls.Add(stripBar);

			// plot button
			ToolStripButton button = new ToolStripButton();
			button.Text = Resources.PlotButtonText;
			button.Icon = "PlotExplorer.gif";
			button.DisplayStyle = ToolStripItemDisplayStyle.Image;
            // Splitted lets the drop-down of download resolutions hang off the print button.
            button.Splitted = true;
            if (previewType == PreviewType.DWF)
            {
                button.WebClickCode = String.Format("WebPlotDwfPrint(\"{0}\")", dwfViewer.Guid);
            }
            else
            {
                button.WebClickCode = "WebPlotPngPrint(this);";
            }
			stripBar.Items.Add(button);
		    
            ToolStripDropDown dropDown = new ToolStripDropDown (button);
            button.ChildDropDown = dropDown;

            // generate event

            WebCustomContentEvent pictureDownload = new WebCustomContentEvent();
            // One event serves every resolution entry; each entry passes its DPI in the client
            // call, and PictureDownload_Execute reads it back as the DPI query value.
            pictureDownload.Execute += PictureDownload_Execute;

            SortedList<int, int> resList = ReadSupportedResolutions();

            // SortedList keys come out ascending, so the entries are listed from lowest to highest
            // DPI.
            foreach (int dpi in resList.Keys)
            {
                ToolStripButton subButton = new ToolStripButton();
                subButton.Text = String.Format(Resources.DownloadPictureText, dpi);
                subButton.DisplayStyle = ToolStripItemDisplayStyle.Text;
                subButton.WebClickCode = String.Format("WebPlotDownload(\"{0}\", {1})", pictureDownload.Guid, dpi);

                dropDown.Items.Add(subButton);
            }

			stripBar.Items.Add(new ToolStripSeparator());
			{
				ToolStripButton editAttributesButton = new ToolStripButton();
				editAttributesButton.Text = Resources.PlotEditPlotAttributesButtonText;
				editAttributesButton.Icon = "Attributes.gif";
				editAttributesButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
                editAttributesButton.Clicked += ShowFormButtonClicked;
				stripBar.Items.Add(editAttributesButton);
			}
		}

        private SortedList<int, int> ReadSupportedResolutions()
        {
            // The default-level setting falls back to "150|300"; the AppQualifier-level read then
            // falls back to that result, so an app-specific value wins when present.
            string suportedResolution = Document.Settings.ReadString("WEB_PLOT", "SUPPORT_DPI", Renritor.Settings.Dependency.Default, PRESERVED_DPI);
            suportedResolution = Document.Settings.ReadString("WEB_PLOT", "SUPPORT_DPI", Renritor.Settings.Dependency.AppQualifier, suportedResolution);
            string[] resolutions = suportedResolution.Split(new char[] { '|' });
            SortedList<int, int> resList = new SortedList<int, int>();

            foreach(string strDpi in resolutions)
            {
                int l;
                // Entries that do not parse as integers, such as an empty entry from "150||300",
                // are skipped; a repeated value such as "150|150" makes SortedList.Add throw
                // ArgumentException.
                if(Int32.TryParse(strDpi, out l))
                {
                    resList.Add(l, l);
                }
            }
            return resList;
        }

        void PictureDownload_Execute(object sender, WebCustomContentEventArgs e)
        {
            Size newSize = new Size();
            int srcDPI;
            // Only DPI values that are in the configured list are honoured; anything else, missing
            // or unparsable, renders at 96.
            bool convResult = Int32.TryParse(e.page.QueryString("DPI"), out srcDPI);
            if (!convResult || !ReadSupportedResolutions().ContainsKey(srcDPI))
            {
                srcDPI = DEFAULT_DPI;
            }
            // change screen dpi to src dpi 
            newSize.Width = (int)(Conversion.FromUnitToUnit(plot.PlotInfo.PaperWidth, MeasuringUnit.Millimeter, MeasuringUnit.Pixel) * srcDPI);
            newSize.Height = (int)(Conversion.FromUnitToUnit(plot.PlotInfo.PaperHeight, MeasuringUnit.Millimeter, MeasuringUnit.Pixel) * srcDPI);

            //Ansicht wird im Querformat (Wert Landscape = true) angezeigt, wenn die Breite von Paper groesser ist als die Hoehe
            //oder die Ansicht im Hochformant, wenn Hoehe groesser ist als Breite.
            //Da wir die Groesse nicht hier beeinflusen konnen, rechnen wir es im Gegenteil, wenn es falsche Seite liegt.
            if (newSize.Width < newSize.Height && plot.PlotInfo.IsLandscape || newSize.Width > newSize.Height && !plot.PlotInfo.IsLandscape)
            {
                int v = newSize.Width;
                newSize.Width = newSize.Height;
                newSize.Height = v;
            }
            
            try
            {
                using (Bitmap bmp = mapInterface.GeneratePicture(plot, newSize, Application.SharedValues.GetValue("MapAgentUrl"), srcDPI))
                {
                    using (MemoryStream stream = new MemoryStream()) 
                    {
                        // The inner catch covers PNG encoding and writing and reports through a
                        // message box; the outer catch covers picture generation and returns the
                        // exception message as plain text.
                        try
                        {
                            bmp.Save(stream, ImageFormat.Png);

                            e.page.ResponseContentType = "image/png";
                            e.page.BinaryWrite(stream.ToArray());
                        }
                        catch (Exception)
                        {
                            Application.MessageBox(Resources.GenerateDownloadErrorMessage, Path.GetTempPath());
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                e.page.ResponseContentType = "text/plain";
                e.page.WriteLine(ex.Message);
            }

        }
	    
		
		private void InitialDWFViewer() {
			// The viewer is created once and reused on later resize calls; only its size and
			// parameters are refreshed.
			if (dwfViewer == null) 
			{
				dwfViewer = new PltDWFViewerControl();
				previewPanel.Controls.Add(dwfViewer);				
			}
	        
		    dwfViewer.Size = viewerSize;
            
			// The map definition comes from the main map's display model when there is a main map,
			// otherwise from the plot's own display model, falling back to the default definition.
			string src = String.Format("../mapagent/mapagent.fcgi?OPERATION=GETMAP&VERSION=1.0&MAPDEFINITION={0}&DWFVERSION=6.01&EMAPVERSION=1.0&LOCALE=en&SESSION={1}&reload=false",
            plot.MainMap == null
              ? displayModelSettings.MapDefinitionForPlotDisplayModelOrDefault(plot.DisplayModel)
              : displayModelSettings.MapDefinitionForPlotDisplayModelOrDefault(plot.MainMap.DisplayModel),
            Application.SharedValues.GetValue("MgSessionId"));
            
            dwfViewer.SetParameter("Src", src);
			
			int plotDpi = DEFAULT_DPI;

			// evaluate paper scale
			double viewerWidthInInch = viewerSize.Width / 96d;
			BoundingCube paperBounds = plot.PaperCover.Bounds;
			MeasuringUnit plotDistanceUnit = plot.Connection.Connection.GetUnit(MeasuringUnitType.Distance);
			double paperWidthInPx = Conversion.FromUnitToUnit(paperBounds.Width, plotDistanceUnit, MeasuringUnit.Pixel);
			double paperScale = paperWidthInPx / viewerWidthInInch;
			
			// The scale is passed twice and the paper centre is passed in invariant culture so the
			// script always receives '.' decimals.
			base.Web.RegisterOnLoadJavaScript(String.Format("WebPlotDwfSetViewPort('{0}', {1}, {2}, '{3}', {4}, {5}, {6});",
                                                dwfViewer.Guid,
			                                     plotDpi,
			                                     paperScale.ToString(CultureInfo.InvariantCulture),
			                                     filterPlotLayersWebEvent.Guid,
			                                     paperScale.ToString(CultureInfo.InvariantCulture),
			                                     plot.PaperCover.Bounds.CenterPoint.X.ToString(CultureInfo.InvariantCulture),
			                                     plot.PaperCover.Bounds.CenterPoint.Y.ToString(CultureInfo.InvariantCulture)
			                                    ));
			
			dwfViewer.SetParameter("NavpaneVisible", "false");
			dwfViewer.SetParameter("ToolbarVisible", "false");
		}

		private void InitialPNGViewer() {
            if (pngViewer == null) 
            {
                // The viewer gets the Guids of the preview-stream and print-picture events, which
                // it uses to call back into this form.
                pngViewer = new PltPNGViewerControl(webBinaryStreamEvent.Guid, generatePrintPictureEvent.Guid);
                previewPanel.Controls.Add(pngViewer);
			}
	    }

		private void WebBinaryStreamEventExecute(object sender, WebCustomContentEventArgs e)
		{
			PlotTBVariableHelper helper = new PlotTBVariableHelper();
			// Default TB variables for the plot are written to the connection before rendering, at
			// the current fitted viewerSize.
			helper.WriteTBVariable(plot.Connection.Connection, helper.GetDefaultTBVariables(plot));
			using (Bitmap bmp = mapInterface.GeneratePicture(plot, viewerSize))
			{
				using (MemoryStream stream = new MemoryStream())
				{
					try
					{
						bmp.Save(stream, ImageFormat.Png);
		
						e.page.ResponseContentType = "image/png";
						e.page.BinaryWrite(stream.ToArray());
					}
					catch (Exception)
					{
						Application.MessageBox(Resources.GeneratePngPreviewErrorMessage, Path.GetTempPath());
					}
				
				}
			}
		}

        private void GeneratePrintPictureEventExecute(object sender, WebCustomContentEventArgs e)
        {
            Size newSize = new Size();
            int srcDPI;
            int srcDPIy;
            SortedList<int, int> resList = ReadSupportedResolutions();
            // The cap is the largest configured DPI but never below 96. Example: "150|300" with
            // XDPI=600 and no YDPI gives X 300 and Y 96, rendered at DPI 300.
            int maxDPI = resList.Count > 0 ? Math.Max(DEFAULT_DPI, resList.Keys[resList.Count - 1]) : DEFAULT_DPI;
            bool convResult = Int32.TryParse(e.page.QueryString("XDPI"), out srcDPI);
            if (!convResult || srcDPI <= 0)
            {
                srcDPI = DEFAULT_DPI;
            }
            srcDPI = Math.Min(srcDPI, maxDPI);
            convResult = Int32.TryParse(e.page.QueryString("YDPI"), out srcDPIy);
            if (!convResult || srcDPIy <= 0)
            {
                srcDPIy = DEFAULT_DPI;
            }
            srcDPIy = Math.Min(srcDPIy, maxDPI);
            // change screen dpi to src dpi 
            newSize.Width = (int) (Conversion.FromUnitToUnit(plot.PlotInfo.PaperWidth, MeasuringUnit.Millimeter, MeasuringUnit.Pixel)*srcDPI);
            newSize.Height = (int)(Conversion.FromUnitToUnit(plot.PlotInfo.PaperHeight, MeasuringUnit.Millimeter, MeasuringUnit.Pixel) * srcDPIy);

            //Ansicht wird im Querformat (Wert Landscape = true) angezeigt, wenn die Breite von Paper groesser ist als die Hoehe
            //oder die Ansicht im Hochformant, wenn Hoehe groesser ist als Breite.
            //Da wir die Groesse nicht hier beeinflusen konnen, rechnen wir es im Gegenteil, wenn es falsche Seite liegt.
            if (newSize.Width < newSize.Height && plot.PlotInfo.IsLandscape || newSize.Width > newSize.Height && !plot.PlotInfo.IsLandscape)
            {
                int v = newSize.Width;
                newSize.Width = newSize.Height;
                newSize.Height = v;
            }

            // Unlike PictureDownload_Execute, there is no catch around generation here, so a
            // rendering failure propagates out of the handler.
            using (Bitmap bmp = mapInterface.GeneratePicture(plot, newSize, Application.SharedValues.GetValue("MapAgentUrl"), Math.Max(srcDPI,srcDPIy)))
            {
                // Turn it, when it must on the side
                if (bmp.Width > bmp.Height)
                {
                    bmp.RotateFlip(RotateFlipType.Rotate90FlipNone);
                }
                
                using (MemoryStream stream = new MemoryStream())
                {
                    try
                    {
                        bmp.Save(stream, ImageFormat.Png);

                        e.page.ResponseContentType = "image/png";
                        e.page.BinaryWrite(stream.ToArray());
                    }
                    catch (Exception)
                    {
                        Application.MessageBox(Resources.GeneratePngPreviewErrorMessage, Path.GetTempPath());
                    }

                }
            }
        }
		
		private void CloseButtonClicked(object sender, EventArgs e)
		{
			Close(System.Windows.Forms.DialogResult.Cancel);
		}

        private void ShowFormButtonClicked(object sender, EventArgs e)
        {
            // The dialog opens only if the document has a dialog registered for the feature's
            // class.
            if (plot != null)
            {
                var form = library.Connection.Document.Dialogs[plot.Feature.FeatureClass];
                if (form != null)
                {
                    library.Connection.Document.OpenDialog(plot.Feature);
                }
            }
        }

		#endregion
		
		private void ResizedWebEventExecute(object sender, WebEventArgs e)
		{
            // values: width,height
            string[] values = e.Value.Split(new char[] {','});
            int width;
            int height;
            // If either part of "width,height" is not an integer, nothing is resized.
            if(Int32.TryParse(values[0], out width) && Int32.TryParse(values[1], out height))
            {
                // The container's top offset is subtracted so its bottom edge lands at the
                // reported height.
                height -= previewPanelContainer.Location.Y;
                Size containerSize = new Size(width, height);

                previewPanelContainer.Size = containerSize;
                // The panel keeps its offset as a margin on both sides. Example: container 800x600
                // with panel at (8,8) gives 784x584, and the viewer is then refitted to it.
                previewPanel.Size = new Size(containerSize.Width - 2*previewPanel.Location.X,
                                             containerSize.Height - 2*previewPanel.Location.Y);

                InitializePlotViewer();
            }
		}

		private void PltPreviewPlotFormConfirmed(object sender, ConfirmedEventArgs e)
		{
			if (previewType == PreviewType.DWF)
			{
				mapInterface.RemoveLayerFilter(plot);
			}
		}

		/// <summary>
		/// Called by the client viewport script through the Guid passed in InitialDWFViewer; the
		/// filter is removed again on Confirmed.
		/// </summary>
		private void FilterPlotLayersWebEventExecute(object sender, WebCustomContentEventArgs e)
		{
			mapInterface.FilterLayers(plot);
		}
	}
}
