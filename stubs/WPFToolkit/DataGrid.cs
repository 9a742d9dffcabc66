// Stand-in for the WPF Toolkit's DataGrid (WPFToolkit.dll, xmlns http://schemas.microsoft.com/wpf/2008/toolkit),
// which no package registry here serves. WPF 4 took the toolkit's DataGrid in as
// System.Windows.Controls.DataGrid; these classes are that one under the toolkit's names.
using System.Windows;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.microsoft.com/wpf/2008/toolkit", "Microsoft.Windows.Controls")]
[assembly: XmlnsDefinition("http://schemas.microsoft.com/wpf/2008/toolkit", "Microsoft.Windows.Controls.Primitives")]

namespace Microsoft.Windows.Controls
{
    public class DataGrid : System.Windows.Controls.DataGrid
    {
        /// <summary>Rows are the toolkit's row type, as callers cast them.</summary>
        protected override DependencyObject GetContainerForItemOverride()
        {
            return new DataGridRow();
        }

        protected sealed override void OnSorting(System.Windows.Controls.DataGridSortingEventArgs eventArgs)
        {
            OnSorting(eventArgs as DataGridSortingEventArgs ?? new DataGridSortingEventArgs(eventArgs.Column));
        }

        protected virtual void OnSorting(DataGridSortingEventArgs eventArgs)
        {
            base.OnSorting((System.Windows.Controls.DataGridSortingEventArgs)eventArgs);
        }
    }

    public class DataGridRow : System.Windows.Controls.DataGridRow { }

    public abstract class DataGridColumn : System.Windows.Controls.DataGridColumn { }

    public class DataGridTemplateColumn : System.Windows.Controls.DataGridTemplateColumn { }

    public class DataGridSortingEventArgs : System.Windows.Controls.DataGridSortingEventArgs
    {
        public DataGridSortingEventArgs(System.Windows.Controls.DataGridColumn column) : base(column) { }
    }
}

namespace Microsoft.Windows.Controls.Primitives
{
    public class DataGridCellsPresenter : System.Windows.Controls.Primitives.DataGridCellsPresenter { }
}
