// Autodesk.Map.Metadata (061): the dialog asking the name of a new metadata template (the editor's Make Template),
// written from its caller in MetadataEditor.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Autodesk.Map.Metadata.Dialog
{
    public class MetadataTemplateCreateDialog : Form
    {
        readonly List<MetadataTemplate> _templates;
        readonly TextBox _name = new TextBox { Dock = DockStyle.Top };

        public MetadataTemplateCreateDialog(List<MetadataTemplate> templates)
        {
            _templates = templates;
            Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            AcceptButton = ok;
            CancelButton = cancel;
            Controls.AddRange(new Control[] { _name, ok, cancel });
            ok.Click += (s, e) => Confirm();
        }

        public string TemplateName
        {
            get { return _name.Text.Trim(); }
            set { _name.Text = value; }
        }

        /// <summary>An empty name is refused; an existing one is overwritten only when the user agrees.</summary>
        void Confirm()
        {
            if (TemplateName.Length == 0) return;
            if (_templates != null && _templates.Exists(t => t.Name == TemplateName)
                && MessageBox.Show(ResourceMgr.Instance.GetString("MetadataTemplateExistWarning"), ResourceMgr.Instance.GetString("Title_Warning"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
                return;
            DialogResult = DialogResult.OK;
        }
    }
}
