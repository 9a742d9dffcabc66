/*
 * Handler signature taking a sender and PropertyEventArgs; IUITypeEditorControl's event uses it.
 */
namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public delegate void PropertyValueChangeHandler(object sender, PropertyEventArgs e);
}
