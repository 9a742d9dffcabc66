using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Globalization;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>A converter whose values are offered as a fixed drop-down list (valueList).</summary>
    public class DropdownListConvert : TypeConverter
    {
        protected ArrayList valueList = new ArrayList();

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context) { return true; }

        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context) { return true; }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context) { return new StandardValuesCollection(valueList); }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            return destinationType == typeof(string) || base.CanConvertTo(context, destinationType);
        }
    }

    /// <summary>Shows true/false as the localized Yes/No texts (PROP_Value_True/False).</summary>
    public class LocalizedBooleanConverter : BooleanConverter
    {
        protected static string TrueString { get { return LocalResources.GetString("PROP_Value_True"); } }

        protected static string FalseString { get { return LocalResources.GetString("PROP_Value_False"); } }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is bool)
                return (bool)value ? TrueString : FalseString;
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            string text = value as string;
            if (text == TrueString)
                return true;
            if (text == FalseString)
                return false;
            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>The property grid's converters for a number that is shown as entered, ribbon panel orientation and ribbon separator style.</summary>
    public class NumberErrorReflector : Int32Converter { }

    public class RibbonPanelOrientConverter : EnumConverter
    {
        public RibbonPanelOrientConverter() : base(typeof(RibbonPanelOrient)) { }
    }

    public class RibbonSeparatorStyleConverter : EnumConverter
    {
        public RibbonSeparatorStyleConverter() : base(typeof(RibbonSeparatorStyle)) { }
    }

    /// <summary>A combo box drawn by its owner; VistaTheme tells whether the edit part is themed.</summary>
    public class OwnerDrawComboBox : ComboBox
    {
        public OwnerDrawComboBox()
        {
            DrawMode = DrawMode.OwnerDrawFixed;
        }

        protected static bool VistaTheme
        {
            get { return Application.RenderWithVisualStyles && Environment.OSVersion.Platform == PlatformID.Win32NT && Environment.OSVersion.Version.Major >= 6; }
        }

        /// <summary>Whether an item is being drawn in the edit part of the box.</summary>
        protected static bool IsInEdit(DrawItemState state)
        {
            return (state & DrawItemState.ComboBoxEdit) != 0;
        }
    }

    /// <summary>
    /// Return or Escape pressed in an open drop-down list of a dialog is the list's: it takes the entry (or leaves
    /// it) and the dialog stays. Mono's list does not claim them as input keys, so they reached the dialog's
    /// default or cancel button; the dialogs leave them to the list while one is open.
    /// </summary>
    internal static class OpenList
    {
        public static bool TakesKey(Control dialog, Keys keyData)
        {
            return (keyData == Keys.Return || keyData == Keys.Escape) && IsOpen(dialog);
        }

        static bool IsOpen(Control container)
        {
            foreach (Control c in container.Controls)
                if (c is ComboBox && ((ComboBox)c).DroppedDown || IsOpen(c))
                    return true;
            return false;
        }
    }

    /// <summary>Whether a quick-properties object type shows its tooltip.</summary>
    public enum UIObjectTooltipEnabledState
    {
        UIObjectTooltipDisabled = 0,
        UIObjectTooltipEnabled = 1,
    }

    /// <summary>The kinds of element the program's resource editor stores.</summary>
    public enum AMEResourceElementType
    {
        kAMEMenuMacroItem = 1,
    }

    /// <summary>Image helpers for button images.</summary>
    internal static class BitmapManipulator
    {
        /// <summary>A copy of an image at a size, with its lower-left pixel's colour made transparent.</summary>
        public static Bitmap MakeTransparentBitmapCopy(Image image, Size size)
        {
            if (image == null)
                return null;
            Bitmap copy = new Bitmap(size.Width, size.Height);
            using (Graphics g = Graphics.FromImage(copy))
                g.DrawImage(image, new Rectangle(Point.Empty, size));
            copy.MakeTransparent(copy.GetPixel(0, size.Height - 1));
            return copy;
        }
    }

    /// <summary>A message box with a "do not show again" choice.</summary>
    internal static class SuppressableMessageBox
    {
        public static DialogResult Show(string text, string caption, ref bool showAgain)
        {
            using (Form form = new Form())
            {
                form.Text = caption;
                form.FormBorderStyle = FormBorderStyle.FixedDialog;
                form.ClientSize = new Size(360, 120);
                Label label = new Label { Text = text, Left = 10, Top = 10, Width = 340, Height = 50 };
                CheckBox check = new CheckBox { Text = LocalResources.GetString("DLG_DoNotShowAgain"), Left = 10, Top = 62, Width = 240, Checked = !showAgain };
                Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 270, Top = 85 };
                form.Controls.AddRange(new Control[] { label, check, ok });
                form.AcceptButton = ok;
                DialogResult result = form.ShowDialog();
                showAgain = !check.Checked;
                return result;
            }
        }
    }

    /// <summary>Lists the extended help files of ribbon items and lets the user pick one.</summary>
    internal class UIExtendedHelpFile : Form
    {
        private readonly ListBox list = new ListBox { Dock = DockStyle.Fill };

        /// <summary>The help topic chosen (its key).</summary>
        public string HelpId { get { return list.SelectedItem == null ? null : list.SelectedItem.ToString().Split(new[] { " = " }, StringSplitOptions.None)[0]; } }

        public UIExtendedHelpFile(IDictionary dictionary, ICollection keys)
        {
            Text = LocalResources.GetString("DLG_ExtendedHelpFile");
            foreach (object key in keys)
                list.Items.Add(key + " = " + dictionary[key]);
            Controls.Add(list);
        }
    }

    /// <summary>The editor of a dockable window's default group: the group typed last is offered again.</summary>
    public class DefaultGroupEditor : UITypeEditor
    {
        public static string DefaultGroup { get; set; }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) { return UITypeEditorEditStyle.None; }
    }

    /// <summary>The object types of a quick-properties (or rollover tooltip) collection, as the editor's tree lists them.</summary>
    public class ObjectTypeCollectionTree : CollectionBase
    {
        public ObjectType this[int index] { get { return (ObjectType)List[index]; } }

        public void AddObjectTypesParsedFromCUIFile(ObjectTypeCollection objectTypes)
        {
            foreach (ObjectType type in objectTypes)
                List.Add(type);
        }
    }

    /// <summary>Helpers of the quick-properties editor.</summary>
    public class CustomizeUtils
    {
        /// <summary>Gives a new object type the general (AcDbEntity) properties that are selected.</summary>
        public void InitializeObjectTypeToGeneralSettings(ObjectType newType, ObjectTypeCollection objectTypes)
        {
            ObjectType general = objectTypes.FindWithName("AcDbEntity");
            if (general == null || general == newType)
                return;
            foreach (ObjectPropertyBase property in general.PropCollection)
            {
                ObjectProperty p = property as ObjectProperty;
                if (p != null && p.state == ObjectPropertyBase.ObjectPropertyState.Marked && newType.PropCollection.FindWithName(p.Name) == null)
                    new ObjectProperty(newType, p.Name).state = ObjectPropertyBase.ObjectPropertyState.Marked;
            }
        }

        public void SortByDisplayName(ObjectTypeCollection objectTypes)
        {
            objectTypes.SortByDisplayName();
        }
    }
}

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>The model's label helper in the form two nodes call it (text.ReplaceNewLineWithSpace()).</summary>
    internal static class LabelExtensions
    {
        public static string ReplaceNewLineWithSpace(this string s) { return Util.ReplaceNewLineWithSpace(s); }
    }
}

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A sortable list view whose cells can be edited in place: a click on a cell reports it
    /// (SubItemClicked), StartEditing lays an editor control over the cell, and leaving the editor
    /// (Enter, Escape, losing focus) ends the edit and reports the text (SubItemEndEditing).
    /// </summary>
    public class ListViewEx : ListViewSort
    {
        private Control editor;
        private ListViewItem editItem;
        private int editSubItem;

        public event SubItemEventHandler SubItemClicked;
        public event SubItemEndEditingEventHandler SubItemEndEditing;

        /// <summary>Whether a double click (rather than a single click) starts an edit.</summary>
        public bool DoubleClickActivation { get; set; }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (!DoubleClickActivation)
                ReportClick(e.Location);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (DoubleClickActivation)
                ReportClick(e.Location);
        }

        private void ReportClick(Point location)
        {
            // Mono reports a release where the pointer is by then (a menu shown inside the click): outside the rows it hits none.
            if (!ClientRectangle.Contains(location))
                return;
            ListViewHitTestInfo hit = HitTest(location);
            if (hit.Item == null || hit.SubItem == null || SubItemClicked == null)
                return;
            SubItemClicked(this, new SubItemEventArgs(hit.Item, hit.Item.SubItems.IndexOf(hit.SubItem)));
        }

        public void StartEditing(Control c, ListViewItem item, int subItem)
        {
            if (item == null)
                return;
            EndEditing(true);
            editor = c;
            editItem = item;
            editSubItem = subItem;
            Rectangle bounds = item.SubItems[subItem].Bounds;
            if (subItem == 0 && Columns.Count > 0)
                bounds.Width = Columns[0].Width;
            // The editor lies over the cell in the list's container: in the list, under Mono, it went below the list's rows
            // (drawn, if at all, only until an editor was hidden).
            c.Parent = Parent;
            c.Bounds = Parent.RectangleToClient(RectangleToScreen(bounds));
            c.Text = item.SubItems[subItem].Text;
            c.Visible = true;
            c.BringToFront();
            c.Focus();
            c.Leave += EditorLeave;
            c.PreviewKeyDown += EditorPreviewKeyDown;
            c.KeyPress += EditorKeyPress;
        }

        private void EditorLeave(object sender, EventArgs e) { EndEditing(true); }

        /// <summary>Enter and Escape end the edit (EditorKeyPress), not the dialog (its OK and Cancel buttons).</summary>
        private void EditorPreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            e.IsInputKey |= e.KeyCode == Keys.Return || e.KeyCode == Keys.Escape;
        }

        private void EditorKeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == (char)Keys.Return || e.KeyChar == (char)Keys.Escape)
            {
                e.Handled = true;
                EndEditing(e.KeyChar == (char)Keys.Return);
            }
        }

        /// <summary>Ends the edit: the handlers may cancel it; else the cell takes the editor's text.</summary>
        public void EndEditing(bool acceptChanges)
        {
            if (editor == null)
                return;
            Control c = editor;
            editor = null;
            c.Leave -= EditorLeave;
            c.PreviewKeyDown -= EditorPreviewKeyDown;
            c.KeyPress -= EditorKeyPress;
            SubItemEndEditingEventArgs e = new SubItemEndEditingEventArgs(editItem, editSubItem, acceptChanges ? c.Text : editItem.SubItems[editSubItem].Text, !acceptChanges);
            if (SubItemEndEditing != null)
                SubItemEndEditing(this, e);
            if (!e.Cancel)
                editItem.SubItems[editSubItem].Text = e.DisplayText;
            c.Visible = false;
        }
    }
}

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>Fills a quick-properties object type with the properties of its class, as the program's Properties palette lists them.</summary>
    internal class QuickPropertyControl
    {
        public void GeneratePropertyCollection(ObjectType ot)
        {
            foreach (string name in Autodesk.AutoCAD.Internal.PropertyInspector.ObjectPropertyManagerProperties.GetPropertyNames(ot.ClassName))
                if (ot.PropCollection.FindWithName(name) == null)
                    new ObjectProperty(ot, name);
        }
    }

    /// <summary>The check states of the customization tree's boxes (MultiSelectTreeview's state images).</summary>
    internal static class CheckState
    {
        public const int Unchecked = MultiSelectTreeview.Unchecked;
        public const int Checked = MultiSelectTreeview.Checked;
        public const int Indeterminate = MultiSelectTreeview.Indeterminate;
    }
}
