/*
 * A user control that lists keyboard shortcut entries in a filterable list view, lets the user
 * edit a key in place, delete a row, copy all entries as text or print the visible rows as HTML.
 * Callers fill it with SetEntries, Add or CommandDropped; repopulate then recomputes each entry's
 * active, inactive or unassigned status and rebuilds the rows that pass the Type and Status combo
 * filters. Selection, deletion and key edits are reported through OnEvent, but only while exactly
 * one row is selected. Outside changes come back through updateEntry and removeEntry, which
 * rebuild the view and the key-to-command map.
 */
using System;
using System.Collections;
using System.Globalization;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.IO;
using System.Runtime.InteropServices;
using System.Diagnostics;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Owns the ShortcutsList shown in the view. Each ListViewItem keeps its ShortcutsEntry in Tag,
    /// and selection, printing and editing all read the entry back from there rather than from the
    /// cell text.
    /// </summary>
    public class ShortcutsGroup : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Flag values passed straight to the Win32 MoveFileEx call; printFile uses only
        /// DelayUntilReboot.
        /// </summary>
        public enum MoveFileExFlags
        {
          ReplaceExisting = 0x00000001,
          CopyAllowed = 0x00000002,
          DelayUntilReboot = 0x00000004,
          WriteThrough = 0x00000008,
          CreateHardLink = 0x00000010,
          FailIfNotTrackable = 0x00000020,
        }

        /// <summary>
        /// Filter values for the type combo. repopulate parses the combo's SelectedIndex into this
        /// enum, so the combo items must stay in this order: index 1 gives Accelerator.
        /// </summary>
        [TypeConverter(typeof(EnumDescConverter))]
        public enum Type {
            [Description("PROP_Value_ShortcutType_All")] All,
            [Description("PROP_Value_ShortcutType_Accelerator")] Accelerator,
            [Description("PROP_Value_ShortcutType_TemporaryOverride")] TemporaryOverride
        }

        /// <summary>
        /// Filter values for the status combo, parsed from its SelectedIndex the same way, so index
        /// 3 gives Unassigned.
        /// </summary>
        [TypeConverter(typeof(EnumDescConverter))]
        public enum Status {
            [Description("PROP_Value_ShortcutStatus_All")] All,
            [Description("PROP_Value_ShortcutStatus_Active")] Active,
            [Description("PROP_Value_ShortcutStatus_Inactive")] Inactive,
            [Description("PROP_Value_ShortcutStatus_Unassigned")] Unassigned
        }

        [DllImport("kernel32.dll")]
        public static extern int MoveFileEx (string srcName, string dstName, MoveFileExFlags flags);

        /// <summary>
        /// Declared with an int array so the list view can fill in its column display order in
        /// place.
        /// </summary>
        [DllImport("user32.dll")]
        private static extern int SendMessage(IntPtr hwnd, uint msg, int count, [In, Out, MarshalAs(UnmanagedType.LPArray, ArraySubType = UnmanagedType.I4)] int[] orderArray);

        private const string kRegistrySubKeySuffix = "ShortcutsGroup";

        private const int LVM_FIRST = 0x1000;
        /// <summary>
        /// Window messages that read or set the display order of the list view's columns after the
        /// user drags headers.
        /// </summary>
        private const int LVM_GETCOLUMNORDERARRAY = LVM_FIRST + 59;
        private const int LVM_SETCOLUMNORDERARRAY = LVM_FIRST + 58;

        private string kAllKeys;
        private string kAllStati;
		private KeyTextBox m_keyEditor;
        private ShortcutsList m_entries;
        private const int kScrollbarWidth = 20;
        private System.Windows.Forms.Button buttonCopy;
        private System.Windows.Forms.Button buttonPrint;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox comboBoxType;
        private System.Windows.Forms.ComboBox comboBoxStatus;
        private System.Windows.Forms.TextBox textBoxKeys;
        private ListViewEx listView1;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.MenuItem menuItemDelete;
        private System.ComponentModel.Container components = null;

        public ShortcutsGroup()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

            // Restores the saved list view layout under the ShortcutsGroup registry suffix;
            // StoreToRegistry writes it back under the same suffix.
            LoadFromRegistry();

            // Selecting index 0 in both combos shows every type and every status. The text of
            // these first items is captured just below for later reuse.
            comboBoxType.SelectedIndex = 0;
            comboBoxStatus.SelectedIndex = 0;

            // The order of these images fixes image indices 0, 1 and 2, which a row's
            // StatusImageIndex picks from.
            ImageList imageList = new ImageList();
            imageList.Images.Add((Bitmap)GlobalResources.GetObject("active.gif"));
            imageList.Images.Add((Bitmap)GlobalResources.GetObject("inactive.gif"));
            imageList.Images.Add((Bitmap)GlobalResources.GetObject("unassigned.gif"));
            listView1.SmallImageList = imageList;

            kAllKeys = comboBoxType.Text;
            // Holds the text of the first status item; EndAdding assigns it back to reset the
            // status filter.
            kAllStati = comboBoxStatus.Text;

            textBoxKeys.Visible = false;    // For debugging, re-make visible.

            defineColumns();

			// One shared key editor, hidden and parented to the control until
			// listView1.StartEditing places it over a Keys cell.
			m_keyEditor = new KeyTextBox();
			m_keyEditor.Visible = false;
			m_keyEditor.Parent = this;

            listView1.SubItemClicked += new SubItemEventHandler(this.listView1_SubItemClicked);
            listView1.SubItemEndEditing += new SubItemEndEditingEventHandler(this.listView1_SubItemEndEditing);
            listView1.HideSelection = false;
            listView1.ContextMenu = contextMenu1;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Only managed components are released here, and only when called from Dispose.
            if( disposing )
            {
                if (components != null) 
                    components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.menuItemDelete = new System.Windows.Forms.MenuItem();
            this.buttonCopy = new System.Windows.Forms.Button();
            this.buttonPrint = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.comboBoxType = new System.Windows.Forms.ComboBox();
            this.comboBoxStatus = new System.Windows.Forms.ComboBox();
            this.textBoxKeys = new System.Windows.Forms.TextBox();
            this.listView1 = new Autodesk.AutoCAD.Customization.ListViewEx();

            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Autodesk.AutoCAD.Customization.ShortcutsGroup));

            this.SuspendLayout();
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {this.menuItemDelete});
            this.contextMenu1.Popup += new System.EventHandler(this.contextMenu1_Popup);
            // 
            // menuItemDelete
            // 
            this.menuItemDelete.Index = 0;
            resources.ApplyResources(this.menuItemDelete, "menuItemDelete");
            this.menuItemDelete.Click += new System.EventHandler(this.menuItemDelete_Click);
            // 
            // buttonCopy
            // 
            resources.ApplyResources(this.buttonCopy, "buttonCopy");
            this.buttonCopy.Name = "buttonCopy";
            this.buttonCopy.Click += new System.EventHandler(this.buttonCopy_Click);
            // 
            // buttonPrint
            // 
            resources.ApplyResources(this.buttonPrint, "buttonPrint");
            this.buttonPrint.Name = "buttonPrint";
            this.buttonPrint.Click += new System.EventHandler(this.buttonPrint_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // comboBoxType
            // 
            resources.ApplyResources(this.comboBoxType, "comboBoxType");
            this.comboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxType.Items.AddRange(new object[] {
            resources.GetString("comboBoxType.Items"),
            resources.GetString("comboBoxType.Items1"),
            resources.GetString("comboBoxType.Items2")});
            this.comboBoxType.Name = "comboBoxType";
            this.comboBoxType.SelectedIndexChanged += new System.EventHandler(this.comboBoxType_SelectedIndexChanged);
            // 
            // comboBoxStatus
            // 
            resources.ApplyResources(this.comboBoxStatus, "comboBoxStatus");
            this.comboBoxStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxStatus.Items.AddRange(new object[] {
            resources.GetString("comboBoxStatus.Items"),
            resources.GetString("comboBoxStatus.Items1"),
            resources.GetString("comboBoxStatus.Items2"),
            resources.GetString("comboBoxStatus.Items3")});
            this.comboBoxStatus.Name = "comboBoxStatus";
            this.comboBoxStatus.SelectedIndexChanged += new System.EventHandler(this.comboBoxStatus_SelectedIndexChanged);
            // 
            // textBoxKeys
            // 
            resources.ApplyResources(this.textBoxKeys, "textBoxKeys");
            this.textBoxKeys.Name = "textBoxKeys";
            // 
            // listView1
            // 
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.DoubleClickActivation = false;
            this.listView1.FullRowSelect = true;
            this.listView1.MultiSelect = false;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            this.listView1.SelectedIndexChanged += new System.EventHandler(this.listView1_SelectedIndexChanged);
            // 
            // ShortcutsGroup
            // 
            this.Controls.Add(this.listView1);
            this.Controls.Add(this.textBoxKeys);
            this.Controls.Add(this.comboBoxStatus);
            this.Controls.Add(this.comboBoxType);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.buttonPrint);
            this.Controls.Add(this.buttonCopy);
            this.Name = "ShortcutsGroup";
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        //
        // Local utilities.
        //

        private void defineColumns() {
            // Column order fixes the sub-item indices used elsewhere: 0 is status (icon only,
            // empty text), 1 is name, 2 is keys, 3 is type, 4 is source.
            listView1.Columns.Add(LocalResources.GetString("HEADER_Status"), 18, HorizontalAlignment.Left);
            listView1.Columns.Add(LocalResources.GetString("HEADER_Name"), 50, HorizontalAlignment.Left);
            listView1.Columns.Add(LocalResources.GetString("HEADER_Keys"), 80, HorizontalAlignment.Left);
            listView1.Columns.Add(LocalResources.GetString("HEADER_Type"), 40, HorizontalAlignment.Left);
            listView1.Columns.Add(LocalResources.GetString("HEADER_Source"), 60, HorizontalAlignment.Left);
        }

        /// <summary>
        /// Returns the first selected index, or -1 with no selection; MultiSelect is off, so at
        /// most one row is selected.
        /// </summary>
        private int currentIndex() {
            int selectedCount = listView1.SelectedIndices.Count;
            if (0 >= selectedCount) {
                return -1;
            }
            else {
                return listView1.SelectedIndices[0];
            }
        }

        private ListViewItem currentItem() {
            int selectedIndex = currentIndex();
            if (-1 >= selectedIndex) {
                return null;
            }
            else {
                return listView1.Items[selectedIndex];
            }
        }

        /// <summary>
        /// Reads the entry stored in the selected row's Tag; null when nothing is selected.
        /// </summary>
        private UidPair currentUidPair() {
            ListViewItem item = currentItem();
            if (null != item) {
                return (item.Tag as ShortcutsEntry).UidPair;
            }
            return null;
        }

        /// <summary>
        /// Detaches the selection handler while changing the selection so selecting from code
        /// raises no Select event, then reattaches it.
        /// </summary>
        private void selectIndex(int index) {
            listView1.SelectedIndexChanged -= new EventHandler(this.listView1_SelectedIndexChanged);
            listView1.SelectedItems.Clear();
            ListViewItem item = listView1.Items[index];
            item.Selected = true;
            item.EnsureVisible();
            listView1.SelectedIndexChanged += new EventHandler(this.listView1_SelectedIndexChanged);
        }

        /// <summary>
        /// Rebuilds every row from m_entries under the current combo filters. With a null or empty
        /// list the view is left cleared.
        /// </summary>
        private void repopulate() {
            listView1.Items.Clear();
            if (null != m_entries && 0 < m_entries.Count) {
                // Both filters come from the combo indices: for example Type index 0 and Status
                // index 2 give a filter for all types with status Inactive.
                ShortcutsFilter filter = new ShortcutsFilter(
                    (Type)System.Enum.Parse(typeof(Type), comboBoxType.SelectedIndex.ToString()),
                    (Status)System.Enum.Parse(typeof(Status), comboBoxStatus.SelectedIndex.ToString())
                );

                // Statuses are recomputed before filtering, because Status matching depends on
                // which entry currently owns each key.
                m_entries.setEachLastEntryActive();

                // A first pass counts matches so the item array can be sized exactly before the
                // second pass fills it in list order.
                int ct = 0;
                foreach (ShortcutsEntry entry in m_entries) {
                    ct += (filter.Matches(entry.Filter)) ? 1 : 0;
                }

                ListViewItem[] items = new ListViewItem[ct];
                {
                    int i = 0;
                    foreach (ShortcutsEntry entry in m_entries) {
                        if (filter.Matches(entry.Filter)) {
                            // The first cell is left empty since status is shown only by the image
                            // index; the keys text goes in sub-item 2, where the editor works.
                            items[i] = new ListViewItem(new string[] { "", entry.ShortcutName, entry.Keys, entry.Type.ToString(), entry.Source }, entry.StatusImageIndex);
                            items[i].Tag = entry;
                            i++;
                        }
                    }
                }

                // Hands the whole array to the list view in one call, then resizes the shortcut
                // columns to fit the new rows.
                listView1.repopulate2(items);

                listView1.resizeShortcutColumns();
            }
        }

        /// <summary>
        /// Builds an HTML table of the rows currently shown, in the columns' on-screen order,
        /// writes it to a temp .htm file, prints it, and blocks until the print process exits.
        /// </summary>
        private void printFile() {
            string text = LocalResources.GetString("Print_Header");

            // Generate the header.

            text += @"<tr>";
            {
                // Asks the list view for its column display order; a result of zero or less means
                // the query failed, so the identity order 0, 1, 2, 3, 4 is used. If the user
                // dragged Keys to the front, the array reads 2, 0, 1, 3, 4.
                int[] orderArray = new int[listView1.Columns.Count];
                int numberRead = SendMessage(listView1.Handle, LVM_GETCOLUMNORDERARRAY, orderArray.Length, orderArray);
                if (numberRead <= 0) {
                    for (int i = 0; i < orderArray.Length; i++) {
                        orderArray[i] = i;
                    }
                }

                foreach (int index in orderArray) {
                    string value;

                    // Column 0 has no header text of its own on screen, so a separate printable
                    // header string is used.
                    if (0 == index) {
                        value = LocalResources.GetString("HEADER_Status_ForPrinting");
                    }
                    else {
                        ColumnHeader columnHeader = listView1.Columns[index];
                        value = columnHeader.Text;
                    }

                    text += string.Format("<th>{0}</th>", value);
                }
            }
            text += @"</tr>";

            // Generate the rows.

            foreach (ListViewItem item in listView1.Items) {
                text += @"<tr>";
                {
                    // The order is queried again for each row, with the same fallback to the
                    // identity order.
                    int[] orderArray = new int[listView1.Columns.Count];
                    int numberRead = SendMessage(listView1.Handle, LVM_GETCOLUMNORDERARRAY, orderArray.Length, orderArray);
                    if (numberRead <= 0) {
                        for (int i = 0; i < orderArray.Length; i++) {
                            orderArray[i] = i;
                        }
                    }

                    foreach (int index in orderArray) {
                        string value;
                        // The status cell holds no text, so the entry's Status string is printed
                        // instead.
                        if (0 == index) {
                            ShortcutsEntry entry = item.Tag as ShortcutsEntry;
                            value = entry.Status;
                        }
                        else {
                            ListViewItem.ListViewSubItem subItem = item.SubItems[index];
                            value = subItem.Text;
                        }

                        // Angle brackets are escaped so key text such as a bracketed key name
                        // cannot be read as HTML tags.
                        value = value.Replace("<", "&lt;");
                        value = value.Replace(">", "&gt;");

                        // An empty value becomes a non-breaking space so the table cell is not
                        // left empty.
                        if (0 >= value.Length) {
                            value = @"&nbsp;";
                        }

                        text += string.Format("<td>{0}</td>", value);
                    }
                }
                text += @"</tr>";
            }

            text += LocalResources.GetString("Print_Footer");

            // GetTempFileName creates a zero-length .tmp file, which is deleted at once. Only the
            // .htm path built from its name is written here and scheduled for removal below.
            string tempFile = System.IO.Path.GetTempFileName();
            string tempPath = System.IO.Path.ChangeExtension(tempFile, ".htm");
            // The .tmp file is removed before the .htm file is written beside it under the same
            // base name.
            File.Delete(tempFile);
            FileStream fs = new FileStream(tempPath, FileMode.Create);
            StreamWriter sw = new StreamWriter(fs, System.Text.Encoding.UTF8);
            sw.Write(text);
            sw.Close();
            fs.Close();

            ProcessStartInfo psi = new ProcessStartInfo();
            psi.FileName = tempPath;
            psi.WindowStyle = ProcessWindowStyle.Normal;

            // Try to find the default "Print" verb.
            // In particular, in Windows Server 2003, there is no default "Print" verb.

            bool hasPrintVerb = false;
            {
                // Verbs lists the shell verbs registered for the .htm extension; the match ignores
                // case.
                string[] verbs = psi.Verbs;
                foreach (string verb in verbs) {
                    if (0 == verb.ToLower(CultureInfo.InvariantCulture).CompareTo("print")) {
                        hasPrintVerb = true;
                        break;
                    }
                }
            }

            if (hasPrintVerb) {
                // The shell print verb needs UseShellExecute; the call waits until that process
                // exits before the file is scheduled for removal.
                psi.UseShellExecute = true;
                psi.Verb = "print";
                Process process = Process.Start(psi);
                if (null != process) {
                    process.WaitForExit();
                    process.Close();
                }
            }
            else {
                // Fallback: rundll32 runs the HTML print entry point of mshtml.dll on the temp
                // file, which needs UseShellExecute off because FileName is now an executable. If
                // either file is missing, nothing is printed.
                psi.UseShellExecute = false;

                string system32Path = Environment.ExpandEnvironmentVariables(@"%SystemRoot%\System32\");
                string rundll32ExePath = system32Path + @"rundll32.exe";
                string mshtmlDllPath = system32Path + @"mshtml.dll";

                if (File.Exists(rundll32ExePath) && File.Exists(mshtmlDllPath)) {
                    psi.FileName = rundll32ExePath;
                    psi.Arguments = mshtmlDllPath + @",PrintHTML """ + tempPath + @"""";
                    Process process = Process.Start(psi);
                    process.WaitForExit();
                    process.Close();
                }
            }

            // With a null destination and DelayUntilReboot, Windows deletes the temp file at the
            // next restart instead of now, while a print process may still hold it.
            MoveFileEx(tempPath, null, MoveFileExFlags.DelayUntilReboot);
        }

        //
        // Event handlers
        //

        private void menuItemDelete_Click(object sender, System.EventArgs e) {
            // The neighbour row to select is found before the Delete event, since the row indices
            // change once the entry is removed.
            int selectedCount = listView1.SelectedIndices.Count;

            // ConfirmDelete gets false here for a single row; with MultiSelect off, more than one
            // selected row does not arise.
            if (0 < selectedCount && MainForm.ConfirmDelete(1 != selectedCount)) {
                int indexToSelectAfterDelete = listView1.indexToSelectAfterDelete();
                UidPair nextReselection = (-1 < indexToSelectAfterDelete) ? (listView1.Items[indexToSelectAfterDelete].Tag as ShortcutsEntry).UidPair : null;

                // FireEvent takes the selected row's UidPair; afterwards the saved neighbour is
                // selected if it is still shown.
                FireEvent(ShortcutsGroupAction.Delete, null);

                ScrollToSingleUid(nextReselection);
            }
        }

        private void comboBoxType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            repopulate();
        }

        private void comboBoxStatus_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            repopulate();
        }

        /// <summary>
        /// Copies the text of every entry in the list, not only the filtered rows, one entry per
        /// line.
        /// </summary>
        private void buttonCopy_Click(object sender, System.EventArgs e)
        {
            if (null != m_entries) {
                Clipboard.SetDataObject(m_entries.ToString());
            }
        }

        private void buttonPrint_Click(object sender, System.EventArgs e)
        {
            printFile();
        }

        /// <summary>
        /// Any selection change made by the user raises a Select event for the single selected
        /// entry.
        /// </summary>
        private void listView1_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            FireEvent(ShortcutsGroupAction.Select, null);
        }

        private void listView1_SubItemClicked(object sender, SubItemEventArgs e) {
            // Only sub-item 2, the Keys column, is editable, and only when the entry's
            // customization section is not read-only.
            if (2 == e.SubItem) {
                ShortcutsEntry entry = e.Item.Tag as ShortcutsEntry;
                if (!entry.Cui.ReadOnly) {
					// Tells the editor whether it is capturing an accelerator key or a temporary
					// override key.
					m_keyEditor.ForAccelerator = (entry.KeyObj is MenuAccelerator);
                    listView1.StartEditing(m_keyEditor, e.Item, e.SubItem);
                }
            }
        }

        private void listView1_SubItemEndEditing(object sender, SubItemEndEditingEventArgs e) {
            if (!e.Cancel) {
                if (2 == e.SubItem) {
                    string displayText = e.DisplayText;
                    ShortcutsEntry entry = e.Item.Tag as ShortcutsEntry;
                    // Nothing happens when the edited text equals the current keys, including a
                    // cancel-free edit that changed nothing.
                    if (entry.Keys != displayText) {
                        string existingCommand = KeyToCommandMap.getCommandForKey(displayText);
                        string newCommand = entry.ShortcutName;
                        // A key already bound to another command is assigned only if the user
                        // accepts the warning; a free key is assigned at once.
                        bool setIt = null == existingCommand;
                        if (!setIt) {
                            setIt = KeysDialog.acceptKeyAssignedWarning2(displayText, existingCommand, newCommand);
                        }

                        if (setIt) {
                            CustomizationElement menuMacroOrOverride = entry.KeyObj;
                            if (menuMacroOrOverride is MenuAccelerator) {
                                try {
                                    (menuMacroOrOverride as MenuAccelerator).AcceleratorShortcutKey = displayText;
                                }
                                catch (ArgumentOutOfRangeException) {
                                    // This should not occur, since the MenuAccelerator Key Editor forbids caller to enter all-one character,
                                    // but may occur if, in a future AutoCAD version, non-alphabet chars are allowed.
                                    // In that future version, the change will occur next time the dialog is opened.
                                }
                            }
                            else if (menuMacroOrOverride is TemporaryOverride) {
                                TemporaryOverride tempOverride = menuMacroOrOverride as TemporaryOverride;
								try {
							        tempOverride.OverrideShortcutKey = displayText;
								}
                                catch (ArgumentOutOfRangeException) {
                                    // This should not occur, since the MenuAccelerator Key Editor forbids caller to enter all-one character,
                                    // but may occur if, in a future AutoCAD version, non-alphabet chars are allowed.
                                    // In that future version, the change will occur next time the dialog is opened.
                                }
							}

                            // The is test also skips a null key object. The Update event carries
                            // the element's own ID, and is raised only if one row is selected.
                            UidPair uidPair = null;
                            if (menuMacroOrOverride is CustomizationElement) {
                                uidPair = new UidPair(entry.Cui, (menuMacroOrOverride as CustomizationElement).ElementID);
                                FireEvent(ShortcutsGroupAction.Update, uidPair);
                            }
                        }
                        else {
                            // Restore the text to its former contents.
                            e.DisplayText = e.Item.SubItems[2].Text = entry.Keys;
                        }
                    }
                }
            }
        }

        // Define an event based on the delegate
        public event ShortcutsGroupEventHandler OnEvent;

        /// <summary>
        /// Events are raised only when exactly one row is selected; with none selected, or an
        /// explicit pair and no selection, nothing is sent. A null uidPair is replaced by the
        /// selected row's pair.
        /// </summary>
        private void FireEvent(ShortcutsGroupAction action, UidPair uidPair) {
            int count = listView1.SelectedIndices.Count;
            if (1 == count) {
                if (null == uidPair) {
                    uidPair = currentUidPair();
                }

                // If the event has one or more subscribers, and the window is nonempty...
                if (this.OnEvent != null) {
                    // Call the event and pass the arguments
                    this.OnEvent(this, new ShortcutsGroupEventArgs(action, uidPair));
                }
            }
        }

        /// <summary>
        /// Saves the list view layout that LoadFromRegistry restores in the constructor.
        /// </summary>
        public void StoreToRegistry() {
            listView1.StoreToRegistry(kRegistrySubKeySuffix);
        }

        public void LoadFromRegistry() {
            listView1.LoadFromRegistry(kRegistrySubKeySuffix);
        }

        //
        // Public API
        //

        public ShortcutsList Entries {
            get {
                return m_entries;
            }
        }

        public bool IsEmpty {
            get {
                // True both before any entry is added and after the list has been emptied.
                return (null == m_entries || 0 == m_entries.Count);
            }
        }

        /// <summary>
        /// Creates the list on first use. Add only appends; the view shows the new entry after the
        /// next repopulate.
        /// </summary>
        public void Add(ShortcutsEntry entry) {
            if (null == m_entries) {
                m_entries = new ShortcutsList();
            }

            m_entries.Add(entry);
        }

        /// <summary>
        /// Sets the type and status combos without their handlers so each assignment does not
        /// trigger its own repopulate; the view is rebuilt once here. Removing a handler that is
        /// not attached has no effect.
        /// </summary>
        private void EndAdding(Type showType) {
            try {
				comboBoxType.SelectedIndexChanged -= new System.EventHandler(this.comboBoxType_SelectedIndexChanged);
			}
			catch {
			}
            try {
    		    comboBoxStatus.SelectedIndexChanged -= new System.EventHandler(this.comboBoxStatus_SelectedIndexChanged);
            }
			catch {
			}

	        // Casting the enum gives the combo index, for example Type.TemporaryOverride selects
	        // index 2.
	        comboBoxType.SelectedIndex = (int)showType;
			// In a drop-down list, assigning the captured first item's text selects that item,
			// resetting the status filter to all statuses.
			comboBoxStatus.Text = kAllStati;
			repopulate();

			// Only with Type.All may the user change the type filter; otherwise the combo is
			// disabled and its handler stays detached.
			if (Type.All == showType) {
				comboBoxType.Enabled = true;
        		comboBoxType.SelectedIndexChanged += new System.EventHandler(this.comboBoxType_SelectedIndexChanged);
			}
			else {
			    comboBoxType.Enabled = false;
			}

		    comboBoxStatus.SelectedIndexChanged += new System.EventHandler(this.comboBoxStatus_SelectedIndexChanged);
        }

        /// <summary>
        /// Replaces the whole entry list, then rebuilds the view shown with the given type filter.
        /// </summary>
        public void SetEntries(ShortcutsList entries, Type showType) {
            m_entries = entries;
            EndAdding(showType);
        }

        /// <summary>
        /// Adds a new accelerator entry, with no keys yet, for each dropped command that belongs to
        /// a real customization section, then redraws showing all types. With nothing added the
        /// view is left as it was.
        /// </summary>
        public void CommandDropped(CommandList commandList) {
            int ct = 0;

        	ShortcutsFilter filter = new ShortcutsFilter(Type.Accelerator, Status.Active);

            foreach (CommandListEntry entry in commandList) {
				if (!entry.IsDummyCui) {
					CustomizationSection cui = entry.Cui;
					MenuMacro menuMacro = cui.getMenuMacro(entry.Uid);
					MenuAccelerator menuAccelerator = new MenuAccelerator(menuMacro, cui.MenuGroup);
					// The empty keys string means repopulate marks these entries unassigned until
					// a key is given.
					Add(new ShortcutsEntry(cui, menuAccelerator, menuAccelerator.ElementID, menuMacro.macro.Name, "", filter));
					ct++;
				}
            }

            if (0 < ct) {
                EndAdding(Type.All);
            }
        }

        public string currentShortcutName() {
            ListViewItem item = currentItem();
            if (null != item) {
                // Sub-item 1 is the Name column set up in defineColumns.
                return item.SubItems[1].Text;
            }

            return null;
        }

        /// <summary>
        /// Finds the first entry whose section and element ID match the changed element, updates
        /// its name or keys, rebuilds the view, and rebuilds the key-to-command map. A changed
        /// object that is not a customization element ends the call.
        /// </summary>
        public void updateEntry(object sender, ShortcutKeyChangedEventArgs eventArgs) {
            bool handled = false;

            int ctEntries = (null == m_entries) ? 0 : m_entries.Count;
            for (int i = 0; !handled && i < ctEntries; i++) {
                CustomizationElement overrideElement = eventArgs.ShortcutKeyChanged as CustomizationElement;
                if (null == overrideElement) {
                    return;
                }
                string uid = overrideElement.ElementID;
                ShortcutsEntry entryForUid = m_entries[i];
                if (entryForUid.Cui == (overrideElement as ElementBase).CustomizationSection && uid == entryForUid.Uid) {
                    bool changed = false;

                    if (ShortcutKeyChangeAction.ChangeShortcutName == eventArgs.ShortcutKeyAction) {
                        changed = true;
                        entryForUid.ShortcutName = eventArgs.ShortcutKeyChanged.ShortcutName();
                    }
                    else if (ShortcutKeyChangeAction.ChangeShortcutKey == eventArgs.ShortcutKeyAction) {
                        changed = true;
						// A null key leaves the old keys in place, but the view is still rebuilt.
						if (eventArgs.ShortcutKeyChanged.ShortcutKey() != null) {
							entryForUid.Keys = eventArgs.ShortcutKeyChanged.ShortcutKey();
						}
                    }

                    if (changed) {
                        // The neighbouring row of the selected one (none while no row is selected) is kept as a
                        // fallback selection in case the edited entry no longer passes the current filter after repopulate.
                        int indexToSelectAfterDelete = (0 < listView1.SelectedIndices.Count) ? listView1.indexToSelectAfterDelete() : -1;
                        UidPair nextReselection = (-1 < indexToSelectAfterDelete) ? (listView1.Items[indexToSelectAfterDelete].Tag as ShortcutsEntry).UidPair : null;

                        repopulate();
                        // Reselects the edited entry; if the filter now hides it, the saved
                        // neighbour is selected instead, or nothing if there was none.
                        if (!ScrollToSingleUid(entryForUid.UidPair)) {
                            ScrollToSingleUid(nextReselection);
                        }
                    }

                    // The map is rebuilt for any matched entry, even when the action was neither a
                    // name nor a key change.
                    KeyToCommandMap.reinit(m_entries);  // Hopefully this is not a performance problem.

                    handled = true;
                }
            }
        }

        /// <summary>
        /// Removes only the first entry matching both the section and the ID, then rebuilds the
        /// view and the map; returns false when no entry matches.
        /// </summary>
        public bool removeEntry(CustomizationSection resolver, string uid) {
            bool handled = false;

            int ctEntries = (null == m_entries) ? 0 : m_entries.Count;
            for (int i = 0; !handled && i < ctEntries; i++) {
                ShortcutsEntry entry = m_entries[i];
                if (entry.Cui == resolver && entry.Uid == uid) {
                    m_entries.RemoveAt(i);
                    repopulate();
                    KeyToCommandMap.reinit(m_entries);
                    handled = true;
                }
            }

            return handled;
        }

        /// <summary>
        /// Searches only the rows currently shown, so an entry hidden by the filters returns false.
        /// Selecting it this way raises no Select event.
        /// </summary>
        public bool ScrollToSingleUid(UidPair uidPair) {
            if (null != uidPair) {
                foreach (ListViewItem item in listView1.Items) {
                    ShortcutsEntry entry = item.Tag as ShortcutsEntry;
                    // Sections are compared by reference and IDs by string value.
                    if (uidPair.Cui == entry.Cui && uidPair.Uid == entry.Uid) {
                        selectIndex(item.Index);
                        return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Every context menu item is disabled without a selection or when the selected entry's
        /// section is read-only.
        /// </summary>
        private void contextMenu1_Popup(object sender, System.EventArgs e)
        {
            UidPair uidPair = currentUidPair();

            foreach (MenuItem menuItem in contextMenu1.MenuItems) {
                if (null == uidPair) {
                    menuItem.Enabled = false;
                }
                else {
                    menuItem.Enabled = !uidPair.Cui.ReadOnly;
                }
            }
        }
    }

    //
    // Class ShortcutsGroupEventArgs
    // Parameter passed by delegate ShortcutsGroupEventHandler to every listener.
    //
    public class ShortcutsGroupEventArgs : EventArgs {
        private ShortcutsGroupAction m_action;
        private CustomizationSection m_cui;
        private string m_uid;
        
        public ShortcutsGroupAction Action {
            get {
                return m_action;
            }
        }

        public CustomizationSection Cui {
            get {
                return m_cui;
            }
        }

        public string Uid {
            get {
                return m_uid;
            }
        }

        /// <summary>
        /// Leaves the section null; the ID is null too, so ToString prints just the action name.
        /// </summary>
        public ShortcutsGroupEventArgs(ShortcutsGroupAction action) {
            m_action = action;
            m_uid = null;
        }

        /// <summary>
        /// uidPair must not be null, since both of its fields are read here.
        /// </summary>
        public ShortcutsGroupEventArgs(ShortcutsGroupAction action, UidPair uidPair) {
            m_action = action;
            m_cui = uidPair.Cui;
            m_uid = uidPair.Uid;
        }

        /// <summary>
        /// Returns the action name, followed by the ID in brackets when there is one, for example
        /// "Update[ID]" for an Update event.
        /// </summary>
        public override string ToString() {
            string suffix = System.Enum.GetName(typeof(ShortcutsGroupAction), Action);

            if (null != m_uid && 0 < m_uid.Length) {
                suffix += "[" + m_uid + "]";
            }

            return suffix;
        }
    }

    /// <summary>
    /// A typed collection of ShortcutsEntry objects in display order; that order decides which
    /// entry owns a key in setEachLastEntryActive.
    /// </summary>
    public class ShortcutsList : System.Collections.CollectionBase {
        public void Add(ShortcutsEntry a)
        {
            List.Add(a);
        }

        /// <summary>
        /// READ-WRITE only
        /// </summary>
        public ShortcutsEntry this[int index] {
            get {
                return (ShortcutsEntry) List[index];
            }
            set {
                List[index] = value;
            }
        }

        public override string ToString()
        {
            string result = string.Empty;
            foreach (ShortcutsEntry entry in this) {
                // Each entry ends with a CRLF, including the last; an empty list gives an empty
                // string.
                result += entry.ToString() + "\r\n";
            }

            return result;
        }

        /// <summary>
        /// 1. Go through List from the end backwards.
        /// 2. Initialize a hash table with key = shortcut and value = null.
        /// 3. Set shortcut status to unassigned if ShortcutKey.Length == 0.
        /// 4. Otherwise, if hash table does not contain shortcut:
        ///    - Set shortcut status to active.
        ///    - Add an entry to hash table with key = shortcut and value = object.
        /// 5. Otherwise:
        ///    - Set shortcut status to inactive.
        /// </summary>
        public void setEachLastEntryActive()
        {
            // Walking backwards makes the last entry holding a given key the active one. For
            // entries A "Ctrl+K", B with no keys, C "Ctrl+K": C becomes active, B unassigned, A
            // inactive.
            int ct = List.Count;
            Hashtable hash = new Hashtable(ct);
            for (int i = ct - 1; 0 <= i; i--) {
                ShortcutsEntry entry = this[i];
                if (0 == entry.Keys.Length) {
                    entry.makeUnassigned();
                }
                else if (!hash.ContainsKey(entry.Keys)) {
                    entry.makeActive();
                    // Only the key's presence in the table matters; the stored value is never
                    // read.
                    hash.Add(entry.Keys, 1);
                }
                else {
                    entry.makeInactive();
                }
            }
        }

        /// <summary>
        /// Counts the entries flagged active, which holds the statuses set by the latest
        /// setEachLastEntryActive run.
        /// </summary>
        public int activeCount() {
            int result = 0;

            foreach (ShortcutsEntry entry in this) {
                result += (entry.Active) ? 1 : 0;
            }
            
            return result;
        }
    }
}
