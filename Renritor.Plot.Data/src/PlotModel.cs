using System;
using System.Collections.Generic;
using Renritor.Data;
using Renritor.Data.UnitSupport;
using Renritor.Graphic;
using Renritor.Plot.Data.Model;

namespace Renritor.Plot.Data
{
    /// <summary>An element of a plot kept as a feature of the plot data model.</summary>
    public interface IPlotEntity
    {
        Feature Feature { get; }

        /// <summary>The plot connection the entity was loaded through.</summary>
        IPlotConnection Connection { get; }
    }

    /// <summary>An item of the plot library, known by its name.</summary>
    public interface IPlotLibraryItem
    {
        string Name { get; }
    }

    /// <summary>A plot or plot template: its maps (the main map first, if any) and the display model it is drawn with.</summary>
    public interface IPlotBase : IPlotEntity, IPlotLibraryItem
    {
        ICollection<IPlotMap> Maps { get; }

        /// <summary>The map the plot is placed by; null where it has none.</summary>
        IPlotMap MainMap { get; }

        IPlotDisplayModelInfo DisplayModel { get; }

        /// <summary>The plot's rotation on its paper, in radians.</summary>
        double Rotation { get; }

        Scale PlotScale { get; }

        /// <summary>The plotter, paper, orientation and margins the plot is sent to the plotter with.</summary>
        IPlotInfo PlotInfo { get; }

        /// <summary>Whether the plot is being worked on (a rendering not yet finished).</summary>
        bool InUse { get; set; }

        /// <summary>Reads the plot and its maps again from the plot tables.</summary>
        void Refresh();
    }

    /// <summary>How a plot is sent to the plotter: plotter and paper names, orientation, paper size (mm), margins.</summary>
    public interface IPlotInfo
    {
        string PlotterName { get; }

        string PaperName { get; }

        bool IsLandscape { get; }

        double PaperWidth { get; }

        double PaperHeight { get; }

        /// <summary>The plot origin's offset from the paper's margin; null where none is set.</summary>
        double? PlotMarginOffsetX { get; }

        double? PlotMarginOffsetY { get; }
    }

    /// <summary>A map place holder of a plot, drawn in the order of its index.</summary>
    public interface IPlotMap : IPlotEntity
    {
        IPlotBase Parent { get; }

        int DrawIndex { get; }

        /// <summary>The display model (and its map) the place holder is drawn with.</summary>
        IPlotDisplayModelInfo DisplayModel { get; }

        /// <summary>The place holder on the paper, in paper units.</summary>
        Polygon PlotCapture { get; }

        /// <summary>The world point shown at the place holder's first corner.</summary>
        Point WorldCapture { get; }

        /// <summary>The rotation of the world in the place holder, in radians.</summary>
        double Orientation { get; }

        Scale PlotMapScale { get; }

        /// <summary>Whether the parts the definitions name are all set.</summary>
        bool IsCaptureDefined(CaptureDefinitions definitions);
    }

    /// <summary>A display model and the name of its map.</summary>
    public interface IPlotDisplayModelInfo
    {
        string DisplayModel { get; }

        string DisplayModelMap { get; }
    }

    /// <summary>The plot data of a data connection.</summary>
    public interface IPlotConnection
    {
        TBConnection Connection { get; }

        /// <summary>The length unit plots are drawn in: the connection's, else meters.</summary>
        void GetDefaultLengthUnit(ref MeasuringUnit lengthUnit, ref bool measuringUnitComplying, ref bool isPhysical);
    }

    /// <summary>The scale a plot or one of its maps is drawn at (1 : Denominator).</summary>
    public struct Scale
    {
        public Scale(double denominator)
            : this()
        {
            Denominator = denominator;
        }

        public double Denominator { get; private set; }

        public bool IsDefined { get { return Denominator > 0; } }

        /// <summary>The denominator; 1 (full size) where the scale is not defined.</summary>
        public double NormalizedDenominator { get { return IsDefined ? Denominator : 1.0; } }
    }
}

namespace Renritor.Plot.Data.Model
{
    /// <summary>The parts of a map place holder's capture.</summary>
    [Flags]
    public enum CaptureDefinitions
    {
        None = 0,
        Geometry = 1,
        Scale = 2,
        WorldPoint = 4,
        Orientation = 8,
        DisplayModel = 16,
        /// <summary>A page of the place holder's own; no place holder of the plot tables keeps one.</summary>
        CustomPage = 32,
        Excluding_CustomPage = Geometry | Scale | WorldPoint | Orientation,
        /// <summary>Every part a place holder of the plot tables can have (a map placed as an external drawing needs them all).</summary>
        All = Excluding_CustomPage | DisplayModel,
        // The names the web plot library (156) checks a place holder's capture by.
        /// <summary>The world point the place holder is inserted at.</summary>
        InsertionPoint = WorldPoint,
        CenterX = WorldPoint,
        CenterY = WorldPoint,
        Rotation = Orientation,
        DisplayModels = DisplayModel,
        /// <summary>What the place holder needs to be printed or drawn as a picture: its paper rectangle, scale, world point and rotation.</summary>
        Print = Excluding_CustomPage,
        Image3D = Excluding_CustomPage
    }
}
