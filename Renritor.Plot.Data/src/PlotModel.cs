using Renritor.Data;

namespace Renritor.Plot.Data
{
    /// <summary>An element of a plot kept as a feature of the plot data model.</summary>
    public interface IPlotEntity
    {
        Feature Feature { get; }
    }

    /// <summary>An item of the plot library, known by its name.</summary>
    public interface IPlotLibraryItem
    {
        string Name { get; }
    }

    /// <summary>A plot or plot template.</summary>
    public interface IPlotBase : IPlotEntity, IPlotLibraryItem
    {
    }

    /// <summary>A map place holder of a plot, drawn in the order of its index.</summary>
    public interface IPlotMap : IPlotEntity
    {
        IPlotBase Parent { get; }

        int DrawIndex { get; }
    }

    /// <summary>The scale a plot or one of its maps is drawn at.</summary>
    public struct Scale
    {
    }
}
