// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (its enumerations), for its callers in 058-063 and 123.
namespace Autodesk.Map.Metadata.Common.UI
{
    /// <summary>
    /// Kinds of property tree nodes. The parts name one kind by several words: a value row (Simple, SimpleValue,
    /// Property, Leaf, Field, Data), an element with child rows (Complex, Element, Container), a heading that groups
    /// rows (Category, Group, GroupNode, PropertyGroup, Folder), a repeated element (Collection), and a structural node
    /// of the schema (NORMAL: sequence, choice, all).
    /// </summary>
    public enum PropertyTreeNodeType
    {
        NORMAL,
        Simple, SimpleValue = Simple, Property = Simple, Leaf = Simple, Field = Simple, Data = Simple,
        Complex, Element = Complex, Container = Complex,
        Category, Group = Category, GroupNode = Category, PropertyGroup = Category, Folder = Category,
        Collection
    }
    public enum PropertyTreeNodeConditionality { Optional, Mandatory, Required, Conditional, ConditionalForced }
    /// <summary>Kinds of a row's value. A row edited by the handler's custom control is Custom (063 says Customized).</summary>
    public enum PropertyTreeNodeDataType { Text, Combobox, Custom, CustomEditor, DateEditor, DateTimeEditor, DecimalEditor, DeclareType, Double, Enum, Enumeration, IntegerEditor, Select, TextEditor, Customized = Custom }
    public enum PopupResult { None, Ok, Cancel }
    public enum TabStripPageState { Normal, Error }
}
