// Stand-in for the map add-on's expression editor API (Autodesk.Gis.UI.ExpressionEditor): the evaluator
// context base a host derives from (preview, active coordinate system, help), the reader of one
// property's values, and the spatial operations a provider offers with the selection kinds they allow.
using System;
using System.Collections.Generic;
using OSGeo.FDO.Filter;

namespace Autodesk.Gis.UI.ExpressionEditor
{
    public abstract class EvaluatorContextBase : IDisposable
    {
        public abstract void Preview(string exprVal);
        public virtual string ActiveCoordinateSystem { get { return ""; } }
        public virtual bool ShowHelp(string keyVal) { return false; }

        /// <summary>What the edited expression must give; the editor shows it and checks literals against it.</summary>
        public ExpectedResultType ExpectedResultType { get; set; }

        /// <summary>Which of the editor's option sets the host asks for.</summary>
        public OptionsInterfaceType UIOptions { get; set; }

        /// <summary>The feature classes (ExtendedFdoClass) whose properties an expression may name; the host fills it.</summary>
        public System.Collections.ArrayList ExtendedFdoClasses { get; } = new System.Collections.ArrayList();

        protected virtual void Dispose(bool disposing) { }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>Reads the values of one property, one feature at a time.</summary>
    public interface ISimpleDataReader
    {
        bool ReadNext();
        object ReadValue();
        void Close();
    }

    public enum SelectionType { Crossing, Inside, Buffer }
    public enum BoundaryType { Window, Polygon, Circle, Polyline, Fence, Point, Line, Area, Object }

    public class SpatialOperationDefinition
    {
        public SpatialOperationDefinition(SelectionType selectionType, BoundaryType boundaryType)
        {
            SelectionType = selectionType;
            BoundaryType = boundaryType;
        }

        public SelectionType SelectionType { get; private set; }
        public BoundaryType BoundaryType { get; private set; }
    }

    /// <summary>A provider's spatial operations and the selections defined over them.</summary>
    public class ExtendedFdoCapability
    {
        public List<SpatialOperations> SpatialOperations { get; } = new List<SpatialOperations>();
        public List<SpatialOperationDefinition> DefinedSpatialOperations { get; } = new List<SpatialOperationDefinition>();
    }
}
