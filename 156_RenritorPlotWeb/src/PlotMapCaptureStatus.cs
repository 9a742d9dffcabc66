/*
 * Takes a snapshot of which capture definitions a plot map has: insertion point, scale, rotation
 * and display models. The constructor asks the map about each definition once and sets the
 * matching flag. The flags have private setters and are set only in the constructor, so they keep
 * the values from construction and do not follow later changes to the map.
 */
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;

namespace Renritor.Plot.Web
{
    public class PlotMapCaptureStatus
    {
        #region Constructor

        /// <summary>
        /// plotMap must not be null, since its method is called directly; each flag stays false
        /// unless the map reports that definition as defined.
        /// </summary>
        public PlotMapCaptureStatus(IPlotMap plotMap)
        {
            // Check content
            if (plotMap.IsCaptureDefined(CaptureDefinitions.InsertionPoint))
            {
                // Insertion defined
                this.IsInsertionDefined = true;
            }

            if (plotMap.IsCaptureDefined(CaptureDefinitions.Scale))
            {
                // Scale defined
                this.IsScaleDefined = true;
            }

            if (plotMap.IsCaptureDefined(CaptureDefinitions.Rotation))
            {
                // Rotation defined
                this.IsRotationDefined = true;
            }

            if (plotMap.IsCaptureDefined(CaptureDefinitions.DisplayModels))
            {
                // Display Model defined
                this.IsDisplayModelDefined = true;
            }
        }
        #endregion

        #region Properties

        public bool IsInsertionDefined
        {
            get;
            private set;
        }

        public bool IsScaleDefined
        {
            get;
            private set;
        }

        public bool IsRotationDefined
        {
            get;
            private set;
        }

        public bool IsDisplayModelDefined
        {
            get;
            private set;
        }

        #endregion
    }
}
