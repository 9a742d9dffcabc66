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

    /// <summary>An item of the plot library, known by its name: a group, a plot or a plot template.</summary>
    public interface IPlotLibraryItem : IPlotEntity
    {
        string Name { get; }

        /// <summary>The items the item holds (a group's groups, plots and templates; none for a plot).</summary>
        ICollection<IPlotLibraryItem> Children { get; }

        /// <summary>The group holding the item; null for the library's root.</summary>
        IPlotLibraryItem Parent { get; }
    }

    /// <summary>A group of the plot library (the root, a plot group or a template group).</summary>
    public interface IPlotLibraryGroup : IPlotLibraryItem
    {
        /// <summary>Whether the group holds a plot or template of the name (any case).</summary>
        bool ContainsPlotBase(string name);
    }

    /// <summary>A group of plots (the library's root is one).</summary>
    public interface IPlotGroup : IPlotLibraryGroup
    {
    }

    /// <summary>A group of plot templates.</summary>
    public interface IPlotTemplateGroup : IPlotLibraryGroup
    {
    }

    /// <summary>The plot library of a connection: its groups, plots and templates under the root.</summary>
    public interface IPlotLibrary
    {
        IPlotGroup Root { get; }
    }

    /// <summary>A plot, made from a template or on its own.</summary>
    public interface IPlot : IPlotBase
    {
        /// <summary>The template the plot was made from; null where none.</summary>
        IPlotTemplate PlotTemplate { get; }

        /// <summary>The plot's map of the draw index; null where it has none.</summary>
        IPlotMap GetMap(long drawIndex);
    }

    /// <summary>A plot template, from which plots are made.</summary>
    public interface IPlotTemplate : IPlotBase
    {
        /// <summary>A new plot of the name in the group, with the template's settings and a copy of each of its maps.</summary>
        IPlot Instantiate(string name, IPlotGroup group);
    }

    /// <summary>A scale the user may choose, by its name.</summary>
    public interface IPlotScaleDef
    {
        string Identifier { get; }

        Scale Scale { get; }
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

        /// <summary>The paper at the insertion point (paper units); null where neither the paper's size nor a map's place is known.</summary>
        Polygon PaperCover { get; }

        /// <summary>The point the paper is placed at (and turned about).</summary>
        Point InsertionPoint { get; }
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

        /// <summary>The display model (and its map) the place holder is drawn with; when set, written to the plot tables.</summary>
        IPlotDisplayModelInfo DisplayModel { get; set; }

        /// <summary>The place holder on the paper, in paper units.</summary>
        Polygon PlotCapture { get; }

        /// <summary>The world point shown at the place holder's first corner.</summary>
        Point WorldCapture { get; }

        /// <summary>The rotation of the world in the place holder, in radians.</summary>
        double Orientation { get; }

        Scale PlotMapScale { get; }

        /// <summary>Whether the parts the definitions name are all set.</summary>
        bool IsCaptureDefined(CaptureDefinitions definitions);

        /// <summary>Places the world point at the place holder, turned by the orientation, at the scale (written to the plot tables).</summary>
        void ResetCapture(Point worldPoint, double orientation, Scale scale);

        /// <summary>The colour behind the map: white where none is set.</summary>
        System.Drawing.Color BackgroundColor { get; }

        /// <summary>Whether the background covers what lies under the map; null where not set.</summary>
        bool? IsBackgroundOpaque { get; }
    }

    /// <summary>A display model and the name of its map.</summary>
    public interface IPlotDisplayModelInfo
    {
        string DisplayModel { get; set; }

        string DisplayModelMap { get; set; }
    }

    /// <summary>The plot data of a data connection.</summary>
    public interface IPlotConnection
    {
        TBConnection Connection { get; }

        /// <summary>The open document of the connection; null where it was made without one.</summary>
        Renritor.Forms.Document Document { get; }

        IPlotLibrary Library { get; }

        /// <summary>The scales the user may choose (PLT_SCALE_DEF), in their order.</summary>
        ICollection<IPlotScaleDef> ScaleDefinitions { get; }

        /// <summary>Whether the connection's database holds the plot tables.</summary>
        bool Valid { get; }

        /// <summary>A display model info of its own (not yet of any place holder).</summary>
        IPlotDisplayModelInfo CreatePlotDisplayModelInfoInstance();

        /// <summary>The length unit plots are drawn in: the connection's, else meters.</summary>
        void GetDefaultLengthUnit(ref MeasuringUnit lengthUnit, ref bool measuringUnitComplying, ref bool isPhysical);
    }

    /// <summary>The scale a plot or one of its maps is drawn at (1 : Denominator).</summary>
    public struct Scale
    {
        private readonly double numerator;

        public Scale(double denominator)
            : this(1.0, denominator)
        {
        }

        /// <summary>The scale numerator : denominator (2 : 1000 draws as 1 : 500).</summary>
        public Scale(double numerator, double denominator)
            : this()
        {
            this.numerator = numerator;
            Denominator = denominator;
        }

        /// <summary>The scale's first number; 0 for a scale made without one.</summary>
        public double Numerator { get { return numerator; } }

        public double Denominator { get; private set; }

        public bool IsNumeratorValid { get { return numerator > 0 && !double.IsInfinity(numerator); } }

        public bool IsDenominatorValid { get { return Denominator > 0 && !double.IsInfinity(Denominator); } }

        public bool IsDefined { get { return IsNumeratorValid && IsDenominatorValid; } }

        /// <summary>The denominator of the scale as 1 : n; 1 (full size) where the scale is not defined.</summary>
        public double NormalizedDenominator { get { return IsDefined ? Denominator / numerator : 1.0; } }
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
