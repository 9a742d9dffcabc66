/*
 * Represents one plotter identified only by its name. Papers first needs an active document. It
 * then gets PlotSettings configured for this plotter from GetPlotSettings, turns the validator's
 * canonical media names into PltPaper objects and caches that list. The GetPaper overloads scan
 * the cache by size or by name. Equality, hashing and ToString use just the name. Dispose disposes
 * the cached papers and clears the cache so it is rebuilt on next use.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using ClrMarshalling;

namespace Renritor.Plot.Api
{
    public partial class PltPlotter : IDisposable, IEquatable<PltPlotter>
    {
        /// <summary>
        /// Null until Papers is first read and again after DisposePapers.
        /// </summary>
        private List<PltPaper> cachedPapers;
        private string plotterName;
        private bool isNonePlotter;
        /// <summary>
        /// Stays false until one of the Supports properties has run CheckSupportedCaps, so the caps
        /// check happens at most once per plotter.
        /// </summary>
        private bool isCapChecked;
        private bool isPlotSupported;
        private bool isPaperSupported;

        /// <summary>
        /// Returns the configured settings through the ref parameter. If SetPlotConfigurationName
        /// throws, the parameter is left unassigned.
        /// </summary>
        private void GetPlotSettings( ref PlotSettings settings )
        {
            using ( PlotSettingsHandle plotsettingswrapper = new PlotSettingsHandle( new PlotSettings( false ) ) )
            {
                try
                {
                    PlotSettingsValidator.Current.SetPlotConfigurationName( plotsettingswrapper.GetPlotSettings(), plotterName, null );
                    // The settings leave the wrapper through release() so they can go back to the
                    // caller, who wraps them again in Papers.
                    settings = plotsettingswrapper.release();
                }
                catch ( Autodesk.AutoCAD.Runtime.Exception ex )
                {
                    // InvalidInput is the one AutoCAD error reported as an unknown plotter name.
                    // Every other error status is rethrown unchanged.
                    if ( ErrorStatus.InvalidInput != ex.ErrorStatus )
                    {
                        throw;
                    }
                    else
                    {
                        throw new PlotterNotFoundException( plotterName );
                    }
                }
            }
        }

        internal PltPlotter( string name )
        {
            if ( null == name )
            {
                throw new ArgumentNullException( "plotterName" );
            }

            this.plotterName = name;
            this.isCapChecked = false;
        }

        /// <summary>
        /// Sets the cache to null even when it was already null, so calling this again is harmless.
        /// </summary>
        private void DisposePapers()
        {
            PltPaper cachedPaper;

            if ( null != cachedPapers )
            {
                foreach ( var paper in cachedPapers )
                {
                    cachedPaper = (PltPaper)paper;

                    if ( cachedPaper is IDisposable ) ( (IDisposable)cachedPaper ).Dispose();
                }
            }
            cachedPapers = null;
        }

        public ICollection<PltPaper> Papers
        {
            get
            {
                // Checked before the cache, so even a cached list is not returned while no
                // document is active.
                if ( null == Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument )
                {
                    throw new DocumentNotOpenException();
                }

                if ( null != cachedPapers )
                {
                    return cachedPapers;
                }
                else
                {
                    PlotSettings settings = null;

                    GetPlotSettings( ref settings );

                    using ( PlotSettingsHandle plotsettingswrapper = new PlotSettingsHandle( settings ) )
                    {
                        var mediaNameList = PlotSettingsValidator.Current.GetCanonicalMediaNameList( plotsettingswrapper.GetPlotSettings() );

                        var papers = new List<PltPaper>();

                        foreach ( string papername in mediaNameList )
                        {
                            var paper = new PltPaper( this, papername );
                            papers.Add( paper );
                        }
                        // Later reads return this same list instance until Dispose clears it.
                        cachedPapers = papers;
                        return cachedPapers;
                    }
                }
            }
        }

        public string PlotterName
        {
            get
            {
                return plotterName;
            }
        }

        public bool IsNonePlotter
        {
            set
            {
                isNonePlotter = value;
            }
            get
            {
                return isNonePlotter;
            }
        }

        public bool SupportsPlotToFile
        {
            get
            {
                // A none plotter answers false without running or recording the caps check.
                if ( isNonePlotter ) return false;

                if ( !isCapChecked ) CheckSupportedCaps();

                isCapChecked = true;

                return isPlotSupported;
            }
        }

        public bool SupportsPlotToPaper
        {
            get
            {
                if ( isNonePlotter ) return false;

                if ( !isCapChecked ) CheckSupportedCaps();

                isCapChecked = true;

                return isPaperSupported;
            }
        }

        /// <summary>
        /// Returns the first cached paper whose width and height each lie within tolerance of the
        /// request. There is no rotation, so for 210 x 297 with tolerance 0.5, a 210.3 x 297 paper
        /// matches but 297 x 210 does not. Papers whose size reads throw PaperNotSupportedException
        /// are skipped. Returns null when nothing matches.
        /// </summary>
        public PltPaper GetPaper( double width, double height, double tolerance )
        {
            PltPaper paper = null;

            if ( Double.IsNaN( width ) || Double.IsInfinity( width ) || width <= 0 )
            {
                throw new ArgumentException( "Parameter has to be a valid double number greater than 0", "width" );
            }
            if ( Double.IsNaN( height ) || Double.IsInfinity( height ) || height <= 0 )
            {
                throw new ArgumentException( "Parameter has to be a valid double number greater than 0", "height" );
            }
            // A tolerance of 0 is allowed and means an exact size match.
            if ( Double.IsNaN( tolerance ) || Double.IsInfinity( tolerance ) || tolerance < 0 )
            {
                throw new ArgumentException( "Parameter has to be a valid double number not less than 0", "tolerance" );
            }

            using ( IEnumerator<PltPaper> paperlist = (IEnumerator<PltPaper>)Papers.GetEnumerator() )
            {
                while ( paperlist.MoveNext() )
                {
                    paper = paperlist.Current;

                    try
                    {
                        if ( System.Math.Abs( paper.PaperWidth - width ) <= tolerance && System.Math.Abs( paper.PaperHeight - height ) <= tolerance ) return paper;
                    }
                    catch ( PaperNotSupportedException )
                    {

                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Looks up a paper of this plotter with the given paper's size, which may be a different
        /// instance from the one passed in.
        /// </summary>
        public PltPaper GetPaper( PltPaper paper, double tolerance )
        {
            if ( null == paper )
            {
                throw new ArgumentNullException();
            }

            return GetPaper( paper.PaperWidth, paper.PaperHeight, tolerance );
        }

        public PltPaper GetPaper( string canonicalPaperName )
        {
            IEnumerator<PltPaper> papersenumerator = null;
            PltPaper pltpaper = null;

            if ( null == canonicalPaperName )
            {
                throw new ArgumentNullException( "canonicalPaperName" );
            }

            var list = Papers;

            using ( papersenumerator = (IEnumerator<PltPaper>)list.GetEnumerator() )
            {
                while ( papersenumerator.MoveNext() )
                {
                    pltpaper = papersenumerator.Current;
                    // string.Equals is ordinal and case-sensitive, so "A4" does not match "a4".
                    if ( pltpaper.PaperName.Equals( canonicalPaperName ) ) return pltpaper;
                }
            }

            return null;
        }

        /// <summary>
        /// Compares names only, ordinally, so two separate instances with the same name are equal.
        /// This matches GetHashCode.
        /// </summary>
        public virtual bool Equals( PltPlotter other )
        {
            if ( ( null == other ) || !other.plotterName.Equals( plotterName ) )
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        public override bool Equals( object other )
        {
            // Any object that is not a PltPlotter becomes null through the as cast, so the result
            // is false.
            return Equals( other as PltPlotter );
        }

        public override int GetHashCode()
        {
            return plotterName.GetHashCode();
        }

        public override string ToString()
        {
            return plotterName;
        }

        /// <summary>
        /// Only releases the cached papers. The name and capability flags stay usable, and a later
        /// read of Papers builds a new list.
        /// </summary>
        protected virtual void Dispose( bool disposing )
        {
            if ( disposing )
            {
                DisposePapers();
            }
        }

        #region Public Members

        public void Dispose()
        {
            Dispose( true );
            GC.SuppressFinalize( this );
        }

        #endregion Public Members
    }
}
