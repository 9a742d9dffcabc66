/*
 * Reports whether an input editor is supported and supplies that editor.
 */
using System.Resources;


namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public interface IInputEditorDescriptor
    {
        bool IsInputEditorSupported();

        IInputEditor GetInputEditor();
    }
}
