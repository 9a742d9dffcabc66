// The survey panel's own interfaces and its property editor, written from their callers.
using System;
using System.Windows.Forms;
using Autodesk.Gis.Map.Survey.ImportExport;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>A survey object exposed to the property grid.</summary>
    public interface ISurveyBase
    {
        object SurveyObject { get; }
        void Save();
        void SetReadOnlyObject(bool isReadOnly);
    }

    /// <summary>Wraps survey objects for the property grid (the extension assembly's generator).</summary>
    public interface IUiExposeObjectCreator
    {
        SurveyBaseExp GenerateUiObject(object obj);
    }

    /// <summary>A dialog with the object's properties in a property grid; OK keeps the edits.</summary>
    public class SurveyObjEditor : Form
    {
        public SurveyObjEditor(ISurveyBase objectToEdit, SurveyObjectType objectType, string title)
        {
            Text = title;
            StartPosition = FormStartPosition.CenterParent;
            Size = new System.Drawing.Size(420, 480);
            var grid = new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = objectToEdit, ToolbarVisible = false };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            buttons.Controls.Add(cancel);
            buttons.Controls.Add(ok);
            Controls.Add(grid);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
        }
    }
}
