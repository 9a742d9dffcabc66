namespace Autodesk.AutoCAD.Customization
{
    using System.ComponentModel;
    using System.Drawing.Design;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;

    /// <summary>
    /// The property grid's editor of a shortcut key (named by the model's property bag): the keys
    /// dialog, whose key box takes the pressed combination; OK gives its text.
    /// </summary>
    internal class AcceleratorKeysEditor : UITypeEditor
    {
        protected virtual bool ForAccelerator { get { return true; } }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, System.IServiceProvider provider, object value)
        {
            IWindowsFormsEditorService service = provider == null ? null : (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            using (KeysDialog dialog = new KeysDialog(ForAccelerator, null, value as string))
            {
                DialogResult result = service != null ? service.ShowDialog(dialog) : dialog.ShowDialog();
                return result == DialogResult.OK ? dialog.Key : value;
            }
        }
    }

    /// <summary>The editor of a temporary override's keys: the keys dialog for overrides.</summary>
    internal class OverrideKeysEditor : AcceleratorKeysEditor
    {
        protected override bool ForAccelerator { get { return false; } }
    }
}
