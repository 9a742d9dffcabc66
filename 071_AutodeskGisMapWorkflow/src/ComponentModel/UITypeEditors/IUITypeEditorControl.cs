/*
 * Exposes a read-only property value plus an OnPropertyValueChanged event of
 * PropertyValueChangeHandler type.
 */
namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
    public interface IUITypeEditorControl
    {
        object PropertyValue { get; }
        event PropertyValueChangeHandler OnPropertyValueChanged;
    }
}
