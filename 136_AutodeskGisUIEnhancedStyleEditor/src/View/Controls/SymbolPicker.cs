using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// The dialog that picks a symbol definition from the library for the symbol combo: the
    /// library's symbol definitions that can draw the geometry, the one picked either copied into
    /// the instance or referred to by its resource.
    /// </summary>
    public class SymbolPicker : Form
    {
        private ListBox _symbols = new ListBox();
        private CheckBox _addAsReference = new CheckBox();

        public SymbolPicker()
        {
            Text = "Symbol Library";
            Width = 400;
            Height = 360;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            _symbols.Dock = DockStyle.Fill;
            _symbols.DoubleClick += (s, e) => { if (_symbols.SelectedItem != null) DialogResult = DialogResult.OK; };
            _addAsReference.Text = "Add as reference";
            _addAsReference.Dock = DockStyle.Bottom;
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            Controls.Add(_symbols);
            Controls.Add(_addAsReference);
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// Lists the library's symbol definitions with the usage the geometry needs (labels stand
        /// at a point whatever the geometry).
        /// </summary>
        public void SetContents(IStyleEditorContext context, GeometryContextType geometry, bool isLabel)
        {
            _symbols.Items.Clear();
            IUtilityContext utility = context != null ? context.UtilityContext : null;
            foreach (string resourceId in SymbolizationHelper.GetSymbolResourceIds(utility))
            {
                SimpleSymbolDefinition simple = SymbolizationHelper.GetSymbolFromResourceId(utility, resourceId) as SimpleSymbolDefinition;
                if (simple != null && !Fits(simple, isLabel ? GeometryContextType.Point : geometry))
                    continue;
                _symbols.Items.Add(resourceId);
            }
        }

        private static bool Fits(SimpleSymbolDefinition symbol, GeometryContextType geometry)
        {
            switch (geometry)
            {
                case GeometryContextType.Point:
                    return symbol.PointUsage != null;
                case GeometryContextType.LineString:
                    return symbol.LineUsage != null;
                case GeometryContextType.Polygon:
                    return symbol.AreaUsage != null || symbol.LineUsage != null;
            }
            return true;
        }

        /// <summary>The resource picked (or to start from).</summary>
        public string ResourceName
        {
            get { return _symbols.SelectedItem as string; }
            set { _symbols.SelectedItem = value; }
        }

        /// <summary>Whether the instance refers to the resource instead of holding a copy.</summary>
        public bool AddAsReference
        {
            get { return _addAsReference.Checked; }
        }
    }
}
