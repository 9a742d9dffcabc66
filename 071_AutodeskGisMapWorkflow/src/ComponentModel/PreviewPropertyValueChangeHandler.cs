/*
 * Handler signature taking a sender and PreviewPropertyValueChangeEventArgs.
 */
namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public delegate void PreviewPropertyValueChangeHandler(object sender, PreviewPropertyValueChangeEventArgs e);
}
