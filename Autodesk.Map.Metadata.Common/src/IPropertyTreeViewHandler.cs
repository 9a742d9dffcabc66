// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library, for its callers in 058-063 and 123.
using System;
using System.Windows.Forms;

namespace Autodesk.Map.Metadata.Common.UI
{
    /// <summary>What a property tree asks of the standard it shows: editing controls, checks, parsing and formatting of node values.</summary>
    public interface IPropertyTreeViewHandler
    {
        void Intialize(PropertyTreeNode node);
        Type ConstructEditingType(PropertyTreeNode node);
        void InitializeEditingControl(Control ctrl, PropertyTreeNode node, object initialFormattedValue, DataGridViewCellStyle cellStyle);
        bool Validate(PropertyTreeNode node, object value);
        object ParseValue(PropertyTreeNode node, IDataGridViewEditingControl ctrl);
        void FormatValue(PropertyTreeNode node, DataGridViewCellFormattingEventArgs e);
    }
}
