using System;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// managed Wrapper for a Autodesk.AutoCAD.DatabaseServices.PlotSettings object
    /// </summary>
    public class PltPaper : IEquatable<PltPaper>, IDisposable
    {
        private string paperName;
        private string localPaperName;
        private PltPlotter plotter;
        
        private PlotSettings settings = new PlotSettings(false);

        private double paperWidth = double.NaN;
        private double paperHeight = double.NaN;

        /// <summary>
        /// NaN in either field means "not yet read". Both fields are assigned only after the host
        /// calls succeed, so after an exception both stay NaN and the next read tries again.
        /// </summary>
        private void InitializePaperSize()
        {
            if (double.IsNaN(paperHeight) || double.IsNaN(paperWidth))
            {
                PlotSettingsValidator validator = PlotSettingsValidator.Current;
                try
                {
                    // Any host error from selecting the device and media is reported as
                    // PlotterNotFoundException, even when the paper name is the cause.
                    validator.SetPlotConfigurationName(settings, plotter.PlotterName, paperName);
                }
                catch (Autodesk.AutoCAD.Runtime.Exception)
                {
                    throw new PlotterNotFoundException(plotter.PlotterName);
                }
                // Refreshes the validator's lists for the configuration just set, before the sizes
                // are read.
                validator.RefreshLists(settings);
                // Model-space settings report the size through PlotPaperSize; layout settings
                // report it through PaperSize.
                Point2d size = settings.ModelType ? settings.PlotPaperSize : settings.PaperSize;
                // Rounds to whole units, with ties going to the even value: 297.4 gives 297, 210.5
                // gives 210 and 211.5 gives 212.
                double width = Math.Round(size.X, 0, MidpointRounding.ToEven);
                double height = Math.Round(size.Y, 0, MidpointRounding.ToEven);

                paperWidth = width;
                paperHeight = height;
            }
        }

        internal PltPaper(PltPlotter plotter, string paper)
        {
            this.plotter = plotter;
            this.paperName = paper;
        }

        private void Clear()
        {
            // Guarded, so a repeated Dispose does not touch a settings object that was already
            // released.
            if (null != settings)
            {
                settings.Dispose();
            }
            settings = null;
        }

        /// <summary>
        /// The paper name of the paper size. This is a media name for one of the enumeration listed
        /// in the PlotSettingsPaperSize_values. The exact paper name depends on the currently
        /// configured plotter. 
        /// This paper name can be used to select the paper size for this PlotSettings object.
        /// </summary>
        public string PaperName
        {
            get
            {
                return paperName;
            }
        }

        /// <summary>
        /// A localized version of the paper name. The exact paper name depends on the currently
        /// configured plotter.
        /// The localized paper name is derived from the PaperName, but is converted to a localized, display
        /// version using the current Locale. 
        /// The returned media name cannot be used to set the paper size. The PaperName should be
        /// used instead.
        /// A runtime exception can be thrown if the paper name cannot be created, or paper height and
        /// width could not be calculated. 
        /// </summary>
        public string LocalPapername
        {
            get
            {
                // The lookup runs only until it succeeds once; later reads return the cached
                // string.
                if (null == localPaperName)
                {
                    InitializePaperSize();
                    PlotSettingsValidator validator = PlotSettingsValidator.Current;
                    try
                    {
                        localPaperName = validator.GetLocaleMediaName(settings, paperName);
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception ex)
                    {
                        // Only InvalidInput is mapped to PaperNotFoundException. Any other host
                        // error is rethrown unchanged, with its stack trace.
                        if (Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput != ex.ErrorStatus)
                        {
                            throw;
                        }
                        else
                        {
                            throw new PaperNotFoundException();
                        }
                    }
                }
                return localPaperName;
            }
        }

        /// <summary>
        /// The height of the current paper size - this is the paper height for the print media, before
        /// any layout margins are removed.
        /// </summary>
        public double PaperHeight
        {
            get
            {
                if (double.IsNaN(paperHeight))
                {
                    InitializePaperSize();
                }
                return paperHeight;
            }
        }

        /// <summary>
        /// The width of the current paper size - this is the paper width for the print media, before
        /// any layout margins are removed.
        /// </summary>
        public double PaperWidth
        {
            get
            {
                if (double.IsNaN(paperWidth))
                {
                    InitializePaperSize();
                }
                return paperWidth;
            }
        }

        /// <summary>
        /// Returns the Plotter object for this paper.
        /// All papers know what Plotter they are from
        /// </summary>
        public PltPlotter Plotter
        {
            get
            {
                PltPlotter result = plotter;
                return result;
            }
        }

        /// <summary>
        /// Overrice Quals - determinies the Equal relationship - units are not importan. 
        /// Will compare:
        /// Plotter name
        /// the page name 
        /// </summary>
        public virtual bool Equals(PltPaper other)
        {
            // Two different instances are equal when their plotters are equal and their canonical
            // paper names match exactly. The localized name and the size are not compared.
            return (null != other) && (this == other || other.plotter.Equals(this.plotter) && other.paperName.Equals(this.paperName));
        }

        public override bool Equals(object other)
        {
            return Equals(other as PltPaper);
        }

        public override int GetHashCode()
        {
            // Uses only the paper name, which equal papers always share, so hashing stays
            // consistent with Equals.
            return this.paperName.GetHashCode();
        }

        public override string ToString()
        {
            // Triggers the localized-name lookup, so ToString can throw PaperNotFoundException.
            return this.LocalPapername;
        }

        /// <summary>
        ///  !!! OBSOLETE !!! Paper size overrrides are not supported, due to being impossible to 
        ///  implelment for all possible cases.
        /// </summary>
        [Obsolete("Don't use - will be removed in TB2012")]
        public bool BatchPlotOverride
        {
            get
            {
                // Always false, and the setter discards its value.
                return false;
            }
            set
            {
            }
        }

        #region implementation of IDisposable

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.Clear();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
