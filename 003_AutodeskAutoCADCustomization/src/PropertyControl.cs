/*
 * Hosts a property grid that edits customization elements through property bags, and swaps it for
 * a read-only rich-text pane with an optional help link when descriptive text is shown.
 * SetProperties and SetCustomizationSectionProperties build a bag from an element or section, keep
 * it and the element in static fields, and hand it to SetProperties2, whose grid assignment fires
 * propertyGrid_SelectedObjectsChanged to attach validation handlers chosen by what the bag
 * contains. BeforeSetValue handlers veto an edit by setting Invalid, and some alert the user,
 * while after-set handlers update dependent properties, the panel preview or the reset-defaults
 * button, which raises this control's event. Two validators and a file-name editor serve
 * image-name and priority properties.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.Text;

using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Internal.Windows;
using System.Drawing.Design;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// The static members tie the control to one live instance: the last constructed control is
    /// returned by Instance, and the selected element and its bag are shared with the static
    /// MarkDirtyAndUpdate, so a second instance would overwrite the first one's state.
    /// </summary>
    public class PropertyControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Set in the constructor and cleared in Dispose, so Instance is null once the control has
        /// been disposed.
        /// </summary>
        private static PropertyControl m_instance;

        // Property event handling
        public delegate void EventDelegate(object from, PropertyEventArgs args);
        /// <summary>
        /// Raised through OnEvent; at present it fires only for a reset-defaults request, with the
        /// bag's section and the element's ID.
        /// </summary>
        public event EventDelegate EventHandler;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components;

        private PropertyGrid propertyGrid;
        private RichTextBox richTextBox1;
        /// <summary>
        /// Guards activateHelpVisibleButton so the toolbar click handler is attached once, although
        /// SetProperties2 calls it on every new bag.
        /// </summary>
        private bool m_helpVisibleButtonHandlerAdded;

        //We need the obj and the bag for resetdefaults.
        private static CustomizationElement m_obj;
        /// <summary>
        /// The element being edited (null when a whole section is shown) and the bag built from it;
        /// both are read by the reset-defaults logic, by MarkDirtyAndUpdate and by several value
        /// handlers.
        /// </summary>
        private static PropertyBag m_bag;

        /// <summary>
        /// Shown only for a single selected MenuMacro and enabled only when that macro can be
        /// reset; see UpdateResetDefaultsButton.
        /// </summary>
        private Button buttonResetDefaults;

        //mTool tips
        private Autodesk.Internal.Windows.ControlToolTip toolTip1 = new Autodesk.Internal.Windows.ControlToolTip();

        /// <summary>
        /// Returns the system ANSI code page, which SetTextPane writes into the RTF header as
        /// \ansicpg so non-ASCII header and body text is read in the right code page.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32.dll", SetLastError = true)]
        static extern int GetACP();   // for Rtf code page

        /// <summary>
        /// The order matters: the grid must exist before setToolBarToolTips reads its internal
        /// toolbar, and the reset button starts hidden until an element is selected.
        /// </summary>
        public PropertyControl()
        {
            // Registered before anything else so Instance is already valid while the rest of
            // construction runs.
            PropertyControl.m_instance = this;

            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            setToolBarToolTips();

             m_helpVisibleButtonHandlerAdded = false;

            // Hidden and disabled until UpdateResetDefaultsButton decides otherwise for a selected
            // MenuMacro.
            displayResetDefaultsButton(false, false);
            //Tool tips
            System.ComponentModel.ComponentResourceManager resources = new ComponentResourceManager(typeof(PropertyControl));
            toolTip1.SetToolTip(this.buttonResetDefaults, resources.GetString("buttonResetDefaults.ToolTip"));
        }

        /// <summary>
        /// Returns single instance.
        /// </summary>
        public static PropertyControl Instance
        {
            // Null before the first construction and after Dispose.
            get { return PropertyControl.m_instance; }
        }

        /// <summary>
        /// Returns the property grid of this control.
        /// </summary>
        public PropertyGrid PropertyGrid
        {
            get { return this.propertyGrid; }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The static references are dropped even when disposing is false, so
            // MarkDirtyAndUpdate and the handlers cannot reach a bag left over from a disposed
            // control.
            PropertyControl.m_instance = null;
            PropertyControl.m_obj = null;
            PropertyControl.m_bag = null;

            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PropertyControl));

            this.propertyGrid = new System.Windows.Forms.PropertyGrid();
            this.richTextBox1 = new System.Windows.Forms.RichTextBox();
            this.buttonResetDefaults = new System.Windows.Forms.Button();
            this.SuspendLayout();

            resources.ApplyResources(this.propertyGrid, "propertyGrid");
            this.propertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
            this.propertyGrid.Name = "propertyGrid";
            this.propertyGrid.PropertySort = System.Windows.Forms.PropertySort.Categorized;
            this.propertyGrid.SelectedObjectsChanged += new System.EventHandler(this.propertyGrid_SelectedObjectsChanged);
            resources.ApplyResources(this.richTextBox1, "richTextBox1");
            this.richTextBox1.Name = "richTextBox1";
           
            resources.ApplyResources(this.buttonResetDefaults, "buttonResetDefaults");
            this.buttonResetDefaults.Name = "buttonResetDefaults";
            this.buttonResetDefaults.Click += new System.EventHandler(this.buttonResetDefaults_Click);

            this.Controls.Add(this.buttonResetDefaults);

            this.Controls.Add(this.propertyGrid);
            this.Controls.Add(this.richTextBox1);
            this.Name = "PropertyControl";
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);
        }

        #endregion

        #region Customizibility event handling
        /// <summary>
        /// Copies nothing and checks for null only, so a subscriber removed between the check and
        /// the call could still be invoked; with no subscribers the event is simply skipped.
        /// </summary>
        protected virtual void OnEvent(PropertyEventArgs args)
        {
            if (EventHandler != null)
                EventHandler(this, args);
        }
        //Query on the Obj that we are working with.
        private bool triggerResetDefaultsEvent()
        {
            
            // The result doubles as the mnemonic return value: Alt+R counts as handled only when
            // the button is both shown and enabled, even if no element is current.
            bool ret = this.buttonResetDefaults.Visible && this.buttonResetDefaults.Enabled;
            if (ret)
            {
                // m_obj is null after SetCustomizationSectionProperties; then nothing is raised
                // although the button state still decides the return value.
                CustomizationElement c = m_obj;
                if (c != null)
                {
                    // Subscribers receive the section that resolves IDs and the element's ID,
                    // which is enough to find and reset the element.
                    OnEvent(new PropertyEventArgs(PropertyEventAction.ResetDefaults,
                        m_bag.UidResolver, c.ElementID));
                }
            }
            return ret;
        }


        private void buttonResetDefaults_Click(object sender, System.EventArgs e)
        {
            triggerResetDefaultsEvent();
        }

        /// <summary>
        /// The only place the button's state is changed; every path goes through it.
        /// </summary>
        private void displayResetDefaultsButton(bool visible, bool enabled)
        {
            buttonResetDefaults.Visible = visible;
            buttonResetDefaults.Enabled = enabled;
        }
        /// <summary>
        /// Rule: visible only for exactly one selected object that is a MenuMacro, enabled only
        /// when isCitizenA and isModified both hold. A section view (m_obj null) or any other
        /// element type leaves it hidden and disabled.
        /// </summary>
        private void UpdateResetDefaultsButton()
        {
            bool visible = false;
            bool canReset = false;

            if (propertyGrid.SelectedObjects.Length == 1)
            {
                MenuMacro menuMacro = m_obj as MenuMacro;
                if (menuMacro != null)
                {
                    visible = true;
                    // A visible but disabled button still blocks the Alt+R mnemonic, since
                    // triggerResetDefaultsEvent needs both flags.
                    canReset = menuMacro.isCitizenA() && menuMacro.isModified();
                }
            }
            displayResetDefaultsButton(visible, canReset);
        }


        /// <summary>
        /// Attached to each bag after it is shown, so editing any property, such as a macro's
        /// command string, can enable or disable the reset button straight away.
        /// </summary>
        private void BagOnAfterSetValue(object sender, PropertySpecEventArgs e)
        {
            UpdateResetDefaultsButton();
        }

        
        #endregion

        /// <summary>
        /// Replaces the grid's toolbar tooltips with localized text shown through toolTip1. The
        /// grid's toolbar is either a ToolBar or a ToolStrip, and both branches set buttons or
        /// items 0, 1 and 4 as sort by category, sort alphabetically and toggle tips.
        /// </summary>
        private void setToolBarToolTips()
        {
            // getToolBar returns null when Controls[0] is not a ToolBar, and then the ToolStrip
            // layout is tried.
            ToolBar tb = getToolBar();
            ToolBar.ToolBarButtonCollection tbButtons;

            if (tb != null)
            {
                
                tbButtons = tb.Buttons;
                tbButtons[0].ToolTipText = LocalResources.GetString("TT_PropertyControl_sortByCategory");
                tbButtons[1].ToolTipText = LocalResources.GetString("TT_PropertyControl_sortAlphabetically");
                tbButtons[4].ToolTipText = LocalResources.GetString("TT_PropertyControl_toggleTips");
                toolTip1.SetToolTipForChildItems(tb);
            }
            else
            {
                // getToolStrip looks at Controls[3]; when neither layout matches, no tooltips are
                // changed.
                ToolStrip ts = getToolStrip();
                if (ts != null)
                {
                    // The strip's own item tooltips are turned off so only toolTip1 shows, and the
                    // text stays as ToolTipText for toolTip1 to read.
                    ts.ShowItemToolTips = false;
                    ToolStripItemCollection tbItems = ts.Items;
                    tbItems[0].ToolTipText = LocalResources.GetString("TT_PropertyControl_sortByCategory");
                    toolTip1.SetToolTip(tbItems[0]);
                    tbItems[1].ToolTipText = LocalResources.GetString("TT_PropertyControl_sortAlphabetically");
                    toolTip1.SetToolTip(tbItems[1]);
                    tbItems[4].ToolTipText = LocalResources.GetString("TT_PropertyControl_toggleTips");
                    toolTip1.SetToolTip(tbItems[4]);
                }
            }
        }

        #region Keyboard handling
        /// <summary>
        /// Overriden to process keyboard navigation for all 3 cases: Alt, Alt+SHIFT, CAPS LOCK
        /// </summary>
        /// <param name="charCode"></param>
        /// <returns></returns>
        protected override bool ProcessMnemonic(char charCode)
        {
            bool ret = false;
            switch (charCode)
            {
                case 'r':
                case 'R':
                    {
                        ret = triggerResetDefaultsEvent();
                        break;
                    }

                case 'o':
                case 'O':
                    {
                        propertyGrid.HelpVisible = !propertyGrid.HelpVisible;
                        ret = true;
                        break;
                    }

                case 'z':
                    {
                        propertyGrid.PropertySort = PropertySort.Alphabetical;
                        ret = true;
                        break;
                    }
                case 'd':
                    {
                        propertyGrid.PropertySort = PropertySort.Categorized;
                        ret = true;
                        break;
                    }
                case 'D':
                    {
                        propertyGrid.PropertySort = PropertySort.CategorizedAlphabetical;
                        ret = true;
                        break;
                    }
            }
            return ret;
        }

        #endregion

        /// <summary>
        /// Index 3 is the only slot examined; a grid whose toolbar sits elsewhere yields null. The
        /// indexer throws if the grid has fewer than four child controls.
        /// </summary>
        private ToolStrip getToolStrip()
        {
            Control.ControlCollection ctrlColl = propertyGrid.Controls;
            if (ctrlColl[3] is System.Windows.Forms.ToolStrip)
            {
                return (System.Windows.Forms.ToolStrip)ctrlColl[3];
            }
            return null;
        }

        /// <summary>
        /// Checks child control 0 only, and returns null when it holds something other than a
        /// ToolBar.
        /// </summary>
        private ToolBar getToolBar()
        {
            Control.ControlCollection ctrlColl = propertyGrid.Controls;
            if (ctrlColl[0] is ToolBar)
            {
                return (ToolBar)ctrlColl[0];
            }
            return null;
        }

        /// <summary>
        /// Connect in the event handler for the on/off property help button.
        /// </summary>
        private void activateHelpVisibleButton()
        {
            // Has effect only for the ToolBar layout; with a ToolStrip it does nothing.
            ToolBar tb = getToolBar();
            if (tb != null)
            {
                // Without the flag every call from SetProperties2 would add one more ButtonClick
                // handler, and one click would toggle the help pane several times.
                if (!m_helpVisibleButtonHandlerAdded)
                {
                    tb.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.onButtonClicked);
                    m_helpVisibleButtonHandlerAdded = true;
                }
                // Index 4 is the same button given the toggle-tips tooltip in setToolBarToolTips.
                ToolBarButton helpVisibleBtn = tb.Buttons[4];  // 4 == on/off help
                helpVisibleBtn.Enabled = true;
            }
        }


        /// <summary>
        /// Toolbar button click event. Toggle (on or off) the help pane.
        /// "Show Selected Item Description" is the only enabled button.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="ea"></param>
        private void onButtonClicked(object sender, ToolBarButtonClickEventArgs ea)
        {
            ToolBarButton tbb = ea.Button;
            // The button is recognized by its image index and not by its position, so only the
            // description toggle flips HelpVisible and the other buttons keep their normal
            // behaviour.
            if (3 == tbb.ImageIndex)
            {  // 3 == button "Show Selected Item Description" (2 == "Show Commands") 
                propertyGrid.HelpVisible = !propertyGrid.HelpVisible;
            }
        }

        /// <summary>
        /// False for null and for "", true for anything else, whitespace included, so " " still
        /// counts as text.
        /// </summary>
        private static bool isNonEmpty(string s) { return null != s && 0 < s.Length; }


        /// <summary>
        /// Handle a click on the help link by invoking help for the specified topic.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void linklabel_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {

            // The link data comes from SetTextPane in the form "file | topic"; for example
            // "guide.chm | topicA" splits into "guide.chm " and " topicA", and Trim gives
            // "guide.chm" and "topicA".
            String link = e.Link.LinkData.ToString();
            String[] helpinfo = link.Split('|');
            String helpfile = helpinfo[0].Trim();
            String helptopicId = helpinfo[1].Trim();

            String msg = String.Format("Help file '{0}'\nTopic ID '{1}'", helpfile, helptopicId);

            // With a running host, help is opened by topic ID only and the file name is not
            // passed; without one, both parts are just shown in a message box.
            if (null != Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current)
            {
                Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, helptopicId);
            }
            else
            {
                MessageBox.Show(this, msg, "Help Link Clicked");
            }
        }

        /// <summary>
        /// Removes the first LinkLabel found. The break both limits it to one label and stops the
        /// foreach after Remove, since changing Controls while enumerating it would throw on the
        /// next step. SetTextPane calls this before adding a label, so at most one exists.
        /// </summary>
        private void removeLinkLabel()
        {
            foreach (Control ctrl in this.Controls)
            { 
                if (ctrl is LinkLabel) 
                {
                    this.Controls.Remove(ctrl);
                    ctrl.Dispose();
                    break;
                }
            }
        }

        // This method calls refresh on propertyGrid, which in turn calls SelectedObject's Get for each of properties 
        // in order to refresh the view.
        public void Refresh2()
        {
            // Refresh re-reads every property from the bag, after which the reset button is
            // recalculated because a value such as the modified state may have changed.
            propertyGrid.Refresh();
            UpdateResetDefaultsButton();
        }

        /// <summary>
        /// Clears the grid only; m_obj, m_bag and the reset button are left as they are, and
        /// propertyGrid_SelectedObjectsChanged returns at once for null.
        /// </summary>
        public void Clear()
        {
            propertyGrid.SelectedObject = null;
        }

        /// <summary>
        /// Builds a fresh bag for the changed workspace toolbar and shows it; unlike SetProperties,
        /// m_obj is left unchanged and no AfterSetValue handler is attached.
        /// </summary>
        public void WSToolbarChangedRefresh(object sender, WSToolbarChangedEventArgs eventArgs)
        {
            PropertyBag propertyBag = new PropertyBagWithObjects(eventArgs.WorkspaceToolbarChanged.CustomizationSection);
            eventArgs.WorkspaceToolbarChanged.FillPropertyBag(propertyBag);
            SetProperties2(propertyBag);
        }

        /// <summary>
        /// Common last step for every bag: it switches from the text pane back to the grid and
        /// stores the bag in m_bag.
        /// </summary>
        public void SetProperties2(PropertyBag propertyBag)
        {
            this.richTextBox1.Visible = false;
            this.propertyGrid.Visible = true;

            // Assigning SelectedObject fires propertyGrid_SelectedObjectsChanged, which attaches
            // the validation handlers before any edit can happen.
            propertyGrid.SelectedObject = m_bag = propertyBag;
            // Only without a default property are all items collapsed and then expanded, so every
            // category starts open; with one, the grid's own selection of that property is left
            // alone.
            if (null == m_bag.DefaultProperty || m_bag.DefaultProperty.Length == 0)
            {
                propertyGrid.CollapseAllGridItems();
                propertyGrid.ExpandAllGridItems();
            }
            
            activateHelpVisibleButton();
        }

        /// <summary>
        /// Order of steps: drop any help link, remember the element, fill a new bag, force
        /// read-only for a read-only section, record the tree node, show the bag, then hook
        /// AfterSetValue and refresh the reset button. The hook follows SetProperties2, and the bag
        /// is new, so it is attached once.
        /// </summary>
        public void SetProperties(CustomizationElement item, CUITreeNode node)
        {
            removeLinkLabel();

            // Set before the bag is built, because UpdateResetDefaultsButton and the handlers
            // fired by SetProperties2 read m_obj.
            m_obj = item;

            m_bag = new PropertyBagWithObjects(item.CustomizationSection);
            item.FillPropertyBag(m_bag);

            // In a read-only section every property spec is locked, and this also keeps
            // propertyGrid_SelectedObjectsChanged from attaching the coordinate, ElementID and
            // Name validators, which require a writable spec.
            if (item.CustomizationSection.ReadOnly)
            {
                //we are a bag so we should look through and update all of the readonly.
                foreach (PropertySpec nextSpec in m_bag.Properties)
                {
                    nextSpec.ReadOnly = true;
                }
            }

            // Name_BeforeSetValue and the Workspace handlers read the tree node from the bag.
            m_bag.SetCurrentTreeNode(node);

            SetProperties2(m_bag);

            m_bag.AfterSetValue += new PropertySpecEventHandler(BagOnAfterSetValue);
            //update the reset defaults display button
            UpdateResetDefaultsButton();
        }

        /// <summary>
        /// Same sequence as SetProperties but for a whole section; m_obj is cleared, so the reset
        /// button stays hidden and the handlers that read m_obj find no element.
        /// </summary>
        public void SetCustomizationSectionProperties(CustomizationSection cs, CUITreeNode node)
        {
            removeLinkLabel();

            m_obj = null;
            m_bag = new PropertyBagWithObjects(cs);
            cs.FillPropertyBag(m_bag);

            // An unresolved file node is also shown fully read-only even when its section is not.
            if (cs.ReadOnly || (node.NodeType.Equals(NodeTypes.UnresolvedCUIFile)))
            {
                //we are a bag so we should look through and update all of the readonly.
                foreach (PropertySpec nextSpec in m_bag.Properties)
                {
                    nextSpec.ReadOnly = true;
                }
            }

            m_bag.SetCurrentTreeNode(node);

            SetProperties2(m_bag);

            m_bag.AfterSetValue += new PropertySpecEventHandler(BagOnAfterSetValue);
            //update the reset defaults display button
            UpdateResetDefaultsButton();
        }

        /// <summary>
        /// Static entry point using the shared bag and element; it needs a prior SetProperties or
        /// SetCustomizationSectionProperties call, since m_bag is null before that and after
        /// Dispose.
        /// </summary>
        public static void MarkDirtyAndUpdate()
        {
            m_bag.markDirtyAndUpdate(m_obj);
        }

        /// <summary>
        /// Replaces the grid with formatted text. It does something only when body is non-empty;
        /// otherwise the pane and grid keep their current visibility and only the reset button and
        /// background change.
        /// </summary>
        public void SetTextPane(string header, string body, string link, string helpfile, string helpTopicId)
        {
            // The reset button never applies to a text page, so it is hidden first.
            displayResetDefaultsButton(false, false);

            richTextBox1.BackColor = SystemColors.Control;

            if (isNonEmpty(body))
            {
                string fontName = Font.FontFamily.Name;

                // The RTF header names the system code page and makes the control's own font
                // family the default font f0, so the text matches the rest of the UI.
                string rtf = @"{\rtf1\ansi\ansicpg" + GetACP() + @"\deff0 " 
                            + @"{\fonttbl {\f0 " + fontName + @";}} " 
                                    + @"\f0";

                // note: fs24 == 12-pt; - fs20 is 10, fs18 is 9; fs30 == 15;
                rtf += @"{\colortbl;\red255\green0\blue0;\red0\green255\blue0;\red0\green0\blue255;} ";
                // Left and right indents of 100 twips each, which keeps the text off the pane
                // edges.
                rtf += string.Format(@"\li{0} \ri{1} ", 100, 100);

                if (isNonEmpty(header))
                {
                    // The header is bold at the larger size and opens with a paragraph break; \b0
                    // turns bold off before the body.
                    rtf += @"\fs30 \b \par " + header + @"\b0";
                }
                // Each newline becomes two paragraph marks, so "A\nB" renders as A, a blank line,
                // then B. Body and header text are inserted as-is, so RTF control characters in
                // them are interpreted rather than shown.
                rtf += @"\fs20 \par \par " + body.Replace("\n", @"\par \par ");

                // The following settings are to make it look good in Vista and Server 2008, 
                //     which overreacts to the presence of the scrollbars 
                rtf += @"}";

                richTextBox1.Rtf = rtf;
                // The grid is hidden while the text pane is shown; SetProperties2 reverses this.
                propertyGrid.Visible = false;
                richTextBox1.Visible = true;
                richTextBox1.ReadOnly = true;
                richTextBox1.ScrollBars = RichTextBoxScrollBars.None;
                richTextBox1.BorderStyle = BorderStyle.None;

                // A label from an earlier page is removed before a new one may be added, keeping
                // at most one.
                removeLinkLabel();

                if (isNonEmpty(link))
                {           
                    LinkLabel labelHelpLink = new LinkLabel();
                    labelHelpLink.LinkColor = Color.Blue;
                    // The whole label text is one link whose data is "helpfile | helpTopicId";
                    // linklabel_LinkClicked splits on '|' and trims, so the spaces around the bar
                    // are harmless.
                    labelHelpLink.Links.Add(0, link.Length, helpfile + " | " + helpTopicId);
                    labelHelpLink.Text = link;
                    labelHelpLink.AutoSize = true;
                    labelHelpLink.LinkClicked += new LinkLabelLinkClickedEventHandler(linklabel_LinkClicked);
                    this.Controls.Add(labelHelpLink);
                    this.AutoScroll = true;

                    // The label goes below the text: X is the first character's X plus the rich
                    // text box's Left, and Y is the last character's Y plus 35, with that Y taken
                    // relative to the rich text box. With the box at Left 8 and the last character
                    // at Y 120, the label lands at (firstX + 8, 155).
                    Point startIndex = richTextBox1.GetPositionFromCharIndex(0);
                    Point lastIndex = richTextBox1.GetPositionFromCharIndex(richTextBox1.TextLength-1);
                    labelHelpLink.Location = new Point(startIndex.X + richTextBox1.Left, lastIndex.Y + 35);
                    labelHelpLink.BringToFront();
                }
            }
        }

        /// <summary>
        /// Attaches handlers to whatever bag is selected. Every subscription is removed and then
        /// added, and removing a delegate with the same target and method takes off an existing
        /// one, so selecting the same bag again never attaches a handler twice.
        /// </summary>
        private void propertyGrid_SelectedObjectsChanged(object sender, System.EventArgs e)
        {
            if (propertyGrid.SelectedObject == null)
                return;
            PropertyBag bag = propertyGrid.SelectedObject as PropertyBag;
            
            if (bag == null)
                return;

            // The internal-value handlers are attached to every bag; they act only when the
            // section has modification entries.
            bag.AfterGetInternalValue -= new PropertySpecEventHandler(CUI_AfterGetInternalValue);
            bag.AfterGetInternalValue += new PropertySpecEventHandler(CUI_AfterGetInternalValue);
            bag.AfterSetInternalValue -= new PropertySpecEventHandler(CUI_AfterSetInternalValue);
            bag.AfterSetInternalValue += new PropertySpecEventHandler(CUI_AfterSetInternalValue);
            
            // Handlers depending on the element type are attached only when the bag contains that
            // type.
            if (bag.BagContainsType(typeof(WorkspaceDockableWindow)))
            {
                bag.AfterSetValue -= new PropertySpecEventHandler(WSESW_AfterSetValue);
                bag.AfterSetValue += new PropertySpecEventHandler(WSESW_AfterSetValue);
                bag.BeforeSetValue -= new PropertySpecEventHandler(WSESW_BeforeSetValue);
                bag.BeforeSetValue += new PropertySpecEventHandler(WSESW_BeforeSetValue);
            }
            if (bag.BagContainsType(typeof(ScreenMenu)))
            {
                bag.BeforeSetValue -= new PropertySpecEventHandler(ScreenMenuLines_BeforeSetValue);
                bag.BeforeSetValue += new PropertySpecEventHandler(ScreenMenuLines_BeforeSetValue);
            }
            if (bag.BagContainsType(typeof(TabletMenu)))
            {
                bag.BeforeSetValue -= new PropertySpecEventHandler(TabletMenuLines_BeforeSetValue);
                bag.BeforeSetValue += new PropertySpecEventHandler(TabletMenuLines_BeforeSetValue);
            }
            if (bag.BagContainsType(typeof(Workspace)))
            {
                bag.BeforeSetValue -= new PropertySpecEventHandler(Workspace_BeforeSetValue);
                bag.BeforeSetValue += new PropertySpecEventHandler(Workspace_BeforeSetValue);
                bag.SetValue -= new PropertySpecEventHandler(Workspace_SetValue);
                bag.SetValue += new PropertySpecEventHandler(Workspace_SetValue);
            }
            if (bag.BagContainsType(typeof(ToolbarControl)))
            {
                bag.AfterSetValue -= new PropertySpecEventHandler(ControlType_SetValue);
                bag.AfterSetValue += new PropertySpecEventHandler(ControlType_SetValue);
            }

            int jj;
            // One shared handler covers all the coordinate-like members; it is attached once when
            // the first writable one is found, hence the break, and positiveInteger_BeforeSetValue
            // itself checks which member is being set.
            foreach (String coord in new String[] { "StartLine", "XCoordinate", "YCoordinate", "Height", "Width", "Columns", "Rows" })
            {
                jj = bag.Properties.IndexOfMemberName(coord);
                if (-1 < jj && !bag.Properties[jj].ReadOnly)
                {
                    bag.BeforeSetValue -= new PropertySpecEventHandler(this.positiveInteger_BeforeSetValue);
                    bag.BeforeSetValue += new PropertySpecEventHandler(this.positiveInteger_BeforeSetValue);
                    break;
                }
            }

            // ElementID and Name validators are attached only when that property exists and can be
            // edited.
            jj = bag.Properties.IndexOfMemberName("ElementID");
            //Don't allow an id to be set to an existing one.
            if (jj >= 0 && !bag.Properties[jj].ReadOnly)
            {
                bag.BeforeSetValue -= new PropertySpecEventHandler(this.UID_BeforeSetValue);
                bag.BeforeSetValue += new PropertySpecEventHandler(this.UID_BeforeSetValue);
            }
            
            jj = bag.Properties.IndexOfMemberName("Name");
            if (jj >= 0 && !bag.Properties[jj].ReadOnly)
            {
                bag.BeforeSetValue -= new PropertySpecEventHandler(Name_BeforeSetValue);
                bag.BeforeSetValue += new PropertySpecEventHandler(Name_BeforeSetValue);
            }
        }


        /// <summary>
        /// For a property whose name equals a modification's menu group display name, the value
        /// shown is replaced by the current element's vertical support for that group; the first
        /// match wins. It relies on m_obj being set.
        /// </summary>
        private void CUI_AfterGetInternalValue(object sender, PropertySpecEventArgs e)
        {
            CustomizationSection uidResolver = e.Bag.UidResolver;
            if (uidResolver.mDiffs == null) return;
            foreach (CustomizationModification mod in uidResolver.mDiffs)
            {
                if (mod.MenuGroupDisplayName == e.Property.Name)
                {
                    e.Value = m_obj.GetVerticalSupport(mod.MenuGroupName);
                    return;
                }
            }
        }

        /// <summary>
        /// Counterpart of CUI_AfterGetInternalValue: writing such a property stores the value,
        /// which must be a bool, as the element's vertical support for the matching group.
        /// </summary>
        private void CUI_AfterSetInternalValue(object sender, PropertySpecEventArgs e)
        {
            CustomizationSection uidResolver = e.Bag.UidResolver;
            if (uidResolver.mDiffs == null) return;
            foreach (CustomizationModification mod in uidResolver.mDiffs)
            {
                if (mod.MenuGroupDisplayName == e.Property.Name)
                {
                    m_obj.SetVerticalSupport(mod.MenuGroupName, (bool)e.Value);
                    return;
                }
            }
        }

        //This will cause the transparency to only be seen if we are using transparency
        private void WSESW_AfterSetValue(object sender, PropertySpecEventArgs e)
        {
            // When UseTransparency is set to yes, TransparencyAmount becomes editable; any other
            // value locks it.
            PropertySpecWithMemberName p = e.Property as PropertySpecWithMemberName;
            if (p != null)
            {
                if (p.MemberName == "UseTransparency")  
                {
                    YesNoIgnoreToggle newVal = (YesNoIgnoreToggle)e.Value;
                    PropertySpec pspec = e.Bag.Properties.GetProperty("TransparencyAmount");
                    if (pspec != null)
                    {
                        pspec.ReadOnly = (newVal == YesNoIgnoreToggle.yntYes) ? false : true;
                        // Assigning the bag again makes the grid rebuild its rows, so the changed
                        // ReadOnly flag shows immediately.
                        propertyGrid.SelectedObject = e.Bag;
                    }
                }
            }
        }

        /// <summary>
        /// Accepts TransparencyAmount only as an int from 0 to 100 inclusive; other members pass
        /// untouched.
        /// </summary>
        private void WSESW_BeforeSetValue(object sender, PropertySpecEventArgs e)
        {
            // only validate Transparency.
            PropertySpecWithMemberName p = e.Property as PropertySpecWithMemberName; 
            if (p == null) return;
            if (p.MemberName == "TransparencyAmount")
            {
                int iTr = 0;
                // A value that is not a boxed int makes the cast below throw, so it is marked
                // invalid with an invalid-number message; iTr then stays 0 and the range check
                // adds no second message.
                if (e.Value is int)
                {
                    iTr = (int)e.Value;
                }
                else
                {
                    try
                    {
                        iTr = (int)e.Value;
                    }
                    catch
                    {
                        e.Invalid = true;
                        showErrorResourceMessage("MSG_InvalidNumber");
                    }
                }
                // Example: 150 fails and shows the range message filled with 0 and 100; 0 and 100
                // both pass.
                if (iTr < 0 || iTr > 100)
                {
                    e.Invalid = true;
                    String sErr = LocalResources.GetString("MSG_InvalidValue");
                    showErrorMessage(String.Format(sErr, "0", "100"));
                }
            }
        }

        /// <summary>
        /// Refuses an ElementID already used by another element of the same section. Looking up the
        /// element's own current ID finds itself, so setting an unchanged ID is allowed. No message
        /// is shown here.
        /// </summary>
        private void UID_BeforeSetValue(object sender, PropertySpecEventArgs e)
        {
            PropertySpecWithMemberNameAndObject p = (PropertySpecWithMemberNameAndObject)e.Property;
            if (p.MemberName == "ElementID")
            {
                //We need to make sure 
                object elt = ((CustomizationElement)p.Obj).CustomizationSection.LookupElement((String)e.Value);
                if (elt != null && p.Obj != elt)
                {
                    e.Invalid = true;
                }
            }
        }

        /// <summary>
        /// For Name, the value is trimmed and, when the bag has a tree node, checked for uniqueness
        /// in the menu group collection matching the element type; a clash marks the edit invalid
        /// and shows a duplicate message naming the node type and the new name. Types outside the
        /// four checked ones, or bags without a tree node, just get the trimmed name.
        /// </summary>
        private void Name_BeforeSetValue(object sender, PropertySpecEventArgs e)
        {
            PropertySpecWithMemberNameAndObject p = (PropertySpecWithMemberNameAndObject)e.Property;
            if (p.MemberName == "Name")
            {
                // The trimmed name is written back into e.Value only when the edit stays valid, so
                // "  Tools " is stored as "Tools".
                String newName = e.Value as String;
                // remove leading and trailing white space
                newName = newName.Trim();

                if (e.Bag.TreeNode != null)
                {
                    String nodeDisplayType = e.Bag.TreeNode.MSTreeView.getElementName(e.Bag.TreeNode);
                    String msg = LocalResources.GetString("MSG_DuplicateElement");
                    if (p.Obj is Panel)
                    {
                        if (!e.Bag.UidResolver.MenuGroup.DashboardPanelSet.Panels.IsNameFree(newName))
                        {
                            e.Invalid = true;
                            msg = String.Format(msg, nodeDisplayType, newName);
                        }
                    }
                    else if (p.Obj is ToolPanel)
                    {
                        if (!e.Bag.UidResolver.MenuGroup.ToolPanels.IsNameFree(newName))
                        {
                            e.Invalid = true;
                            msg = String.Format(msg, nodeDisplayType, newName);
                        }
                    }
                    else if (p.Obj is PopMenu)
                    {
                        if (!e.Bag.UidResolver.MenuGroup.PopMenus.IsNameFree(newName))
                        {
                            e.Invalid = true;
                            msg = String.Format(msg, nodeDisplayType, newName);
                        }
                    }
                    else if (p.Obj is Toolbar)
                    {
                        if (!e.Bag.UidResolver.MenuGroup.Toolbars.IsNameFree(newName))
                        {
                            e.Invalid = true;
                            msg = String.Format(msg, nodeDisplayType, newName);
                        }
                    }
                    if (e.Invalid)
                    {
                        showErrorMessage(msg);
                    }
                    else
                    {
                        e.Value = newName;
                    }
                }
                else
                {
                    e.Value = newName;
                }
            }
            //Limit the ribbonItem keytip to 3 chars, for more usability
            else if (p.Obj is RibbonItem && p.MemberName == "KeyTip")
            {
                // A ribbon item's KeyTip is cut to its first three characters instead of being
                // rejected, so "ABCD" is stored as "ABC".
                String newName = e.Value as String;
                if (newName.Length > 3)
                {
                    e.Value = newName.Remove(3);
                }
            }
        }

        /// <summary>
        /// Accepts NumLines from 0 to 200. A lower count than the spec's default value asks the
        /// user with OK/Cancel, and Cancel vetoes the change.
        /// </summary>
        private void ScreenMenuLines_BeforeSetValue(object sender, PropertySpecEventArgs e)
        {
            PropertySpecWithMemberName p = e.Property as PropertySpecWithMemberName;
            if (p == null) return;
            if (p.MemberName == "NumLines")
            {
                int lineCount = 0;
                if (e.Value is int)
                {
                    lineCount = (int)e.Value;
                }
                else
                {
                    try
                    {
                        lineCount = (int)e.Value;
                    }
                    catch
                    {
                        e.Invalid = true;
                        showErrorResourceMessage("MSG_InvalidNumber");
                    }
                }
                // Example: 250 is refused with the range message filled with 0 and 200; 10 with a
                // default of 24 raises the confirmation instead.
                if (lineCount < 0 || lineCount > 200)
                {
                    e.Invalid = true;
                    String sErr = LocalResources.GetString("MSG_InvalidValue");
                    showErrorMessage(String.Format(sErr, "0", "200"));
                }
                else if (lineCount < (int)p.DefaultValue)
                {
                    String message = LocalResources.GetString("MSG_ScreenMenuLinesReduced");
                    DialogResult result = MessageBox.Show(Form.ActiveForm, LocalResources.GetString("MSG_ScreenMenuLinesReduced"),
                        LocalResources.GetString("Partial_CUI_Load_Title"), MessageBoxButtons.OKCancel);
                    if (result == DialogResult.Cancel)
                    {
                        e.Invalid = true;
                    }
                }
            }
        }

        /// <summary>
        /// Workspace names are refused when empty after trimming, when they equal another
        /// workspace's name, or when they contain one of the characters listed below. Each failure
        /// shows its own task dialog and stops further checks.
        /// </summary>
        private void Workspace_BeforeSetValue(object sender, PropertySpecEventArgs e)
        {
            PropertySpecWithMemberName p = e.Property as PropertySpecWithMemberName;
            if (p == null) return;
            if (p.MemberName == "Name")
            {
                String name = e.Value as String;
                if (name == null)
                    return;
                name = name.Trim();

                if (name.Length == 0)
                {
                    QuadatorTaskDialogs.ShowInvalidNameEmptyNameTD(LocalResources.GetString("MSG_WORKSPACE_TD_NAME"), LocalResources.GetString("MSG_TD_NAME"), IntPtr.Zero);
                    e.Invalid = true;
                    return;
                }

                // The workspace shown in the tree node is the one being renamed; when there is
                // none, its name is taken as empty.
                Workspace defWorkspace = (e.Bag.TreeNode != null) ? (e.Bag.TreeNode.Tag as Workspace) : null;
                String defWorkspaceName = (defWorkspace != null) ? defWorkspace.Name : String.Empty;
                // The compare ignores case, so renaming "Drafting" to "drafting" skips the
                // existence check and is allowed, while taking another workspace's name is
                // refused.
                if (String.Compare(name, defWorkspaceName, true) != 0 && CUITreeNode.workspaceExists(name, e.Bag.UidResolver))
                {
                    QuadatorTaskDialogs.ShowDuplicateNameErrorTD(LocalResources.GetString("MSG_WORKSPACE_TD_NAME"), name, IntPtr.Zero);
                    e.Invalid = true;
                    return;
                }

                if (name.IndexOfAny(new char[] { '<', '>', '/', '\\', '"', ':', ';', '?', '*', '|', ',', '=', '`' }) != -1)
                {
                    QuadatorTaskDialogs.ShowInvalidNameUnsupportedCharactersTD(LocalResources.GetString("MSG_WORKSPACE_TD_NAME"), LocalResources.GetString("MSG_TD_NAME"), IntPtr.Zero);
                    e.Invalid = true;
                }
            }
        }

        /// <summary>
        /// Runs while the name is applied: it stores the trimmed name and renames the workspace's
        /// configuration entry from the old name to the new one. defWorkspace.Name still holds the
        /// old name here.
        /// </summary>
        private void Workspace_SetValue(object sender, PropertySpecEventArgs e)
        {
            PropertySpecWithMemberName p = e.Property as PropertySpecWithMemberName;
            if (p == null) return;
            if (p.MemberName == "Name" && e.Bag.TreeNode != null)
            {
                Workspace defWorkspace = e.Bag.TreeNode.Tag as Workspace;
                if (defWorkspace != null)
                {
                    String newName = e.Value as String;
                    // remove leading and trailing white space
                    newName = newName.Trim();
                    e.Value = newName;

                    CustomizationSection customizationSection = e.Bag.UidResolver;
                    customizationSection.renameWorkspaceConfig(defWorkspace.Name, newName);
                }
            }
        }

        /// <summary>
        /// For a tablet menu's Rows or Columns, refuses a new size whose cell count is over 32766
        /// and asks before shrinking below both the tablet area and the number of items. A non-int
        /// value is refused without a message; an unchanged count returns early.
        /// </summary>
        private void TabletMenuLines_BeforeSetValue(object sender, PropertySpecEventArgs e)
        {
            PropertySpecWithMemberName p = e.Property as PropertySpecWithMemberName;
            if (p == null) return;
            if (p.MemberName == "Rows" || p.MemberName == "Columns")
            {
                int count = 0;
                if (e.Value is int)
                {
                    count = (int)e.Value;
                }
                else
                {
                    try
                    {
                        count = (int)e.Value;
                    }
                    catch
                    {
                        e.Invalid = true;
                        return;
                    }
                }
                TabletMenu tm = m_obj as TabletMenu;
                if (tm != null)
                {
                    // The product is also computed as a double so the limit test cannot be fooled
                    // by int overflow. Example: Columns 400 and Rows set to 100 give 40000, which
                    // exceeds 32766 and is refused.
                    double newRowsOrCols = 0;
                    int newArea = 0;
                    if (p.MemberName == "Rows" && (tm.Rows != count))
                    {
                        newRowsOrCols = ((double)count * tm.Columns);
                        newArea = count * tm.Columns;
                    }
                    else if (p.MemberName == "Columns" && (tm.Columns != count))
                    {
                        newRowsOrCols = ((double)count * tm.Rows);
                        newArea = count * tm.Rows;
                    }
                    else
                    {
                        return;
                    }
                    if (newRowsOrCols > 32766)
                    {
                        String message = LocalResources.GetString("MSG_Too_Many_Tablet_Items");
                        MainForm.ShowAlert(message);
                        e.Invalid = true;
                    }
                    else if (newArea < tm.TabletArea && newArea < tm.TabletMenuItems.Count)
                    {
                        String message = LocalResources.GetString("MSG_Too_Few_Tablet_Items");
                        if (MainForm.ShowMessageBox(message, MessageBoxButtons.OKCancel) == DialogResult.Cancel)
                        {
                            e.Invalid = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Shared by all coordinate-like members and attached to the whole bag, so it first checks
        /// that the member being set is one of them. Accepted values are ints of zero or more; a
        /// non-int gives the invalid-number message and a negative int the positive-integer
        /// message.
        /// </summary>
        private void positiveInteger_BeforeSetValue(object sender, PropertySpecEventArgs e)
        {
            PropertySpecWithMemberName p = (PropertySpecWithMemberName)e.Property;
            bool isAMember = false;
            foreach (String s in new String[] { "StartLine", "XCoordinate", "YCoordinate", "Height", "Width", "Columns", "Rows" })
            {
                if (s == p.MemberName)
                {
                    isAMember = true;
                }
            }
            if (!isAMember)
            {
                return;
            }

            // Starts below the allowed range, but every path that reaches the check assigns it or
            // returns first.
            int value = -1;
            if (e.Value is int)
            {
                value = (int)e.Value;
            }
            else
            {
                try
                {
                    value = (int)e.Value;
                }
                catch
                {
                    e.Invalid = true;
                    showErrorResourceMessage("MSG_InvalidNumber");
                    return;
                }
            }
            if (value < 0)
            {
                e.Invalid = true;
                showErrorResourceMessage("MSG_InvalidPositiveInteger");
            }
        }

        /// <summary>
        /// After any value change on a bag with toolbar controls, the panel preview is redrawn, but
        /// only while it is visible.
        /// </summary>
        private void ControlType_SetValue(object sender, PropertySpecEventArgs e)
        {
            if (MainForm.mainTab.DshbdPanelPreview.Visible)
            {
                MainForm.mainTab.DshbdPanelPreview.UpdatePreview();
            }
        }

        /// <summary>
        /// After the alert, focus goes back to the grid row being edited, so the user can correct
        /// the value right away. It relies on a selected grid item.
        /// </summary>
        public void showErrorMessage(String msg)
        {
            MainForm.ShowAlert(msg);
            propertyGrid.SelectedGridItem.Select();
        }

        /// <summary>
        /// Looks up the localized text for the resource ID and shows it the same way as
        /// showErrorMessage.
        /// </summary>
        public void showErrorResourceMessage(String resId)
        {
            String msg = LocalResources.GetString(resId);
            showErrorMessage(msg);
        }
    }

    /// <summary>
    /// Accepts an image name that is empty, a cached bitmap resource ID, a name classed as a
    /// resource ID, or a file the host services can find. Any other value, or arguments of the
    /// wrong type, are refused and a task dialog is shown.
    /// </summary>
    internal class ImageFileNameValidator : IValidator
    {

        #region IValidator Members

        bool IValidator.isValid(EventArgs e)
        {
            bool isValid = false;

            //The string cannot be empty, and you can only enter BMP's.
            PropertySpecEventArgs p = e as PropertySpecEventArgs;
            if (p == null)
            {
                isValid = false;
            }
            else
            {
                // A null or non-string value becomes null here and so counts as empty, which is
                // accepted.
                String value = p.Value as String;
                //Empty is OK.
                isValid = String.IsNullOrEmpty(value) || BitmapCache.HasResourceId(value);
                if (!isValid)
                {
                    // File lookup is tried only after the resource checks fail, and only when host
                    // services exist; without them the name is refused.
                    if (MenuPackage.GetImageType(value) == MenuPackage.ImageType.eResId)
                    {
                        isValid = true;
                    }
                    else if(CustomizationSection.HostServices != null)
                    {
                        // resolve relative path name using TrustedLocation.
                        isValid = !String.IsNullOrEmpty(CustomizationSection.HostServices.FindFile(value));
                    }
                }
            }
            // The dialog is shown here for every refusal, including a wrong argument type.
            if (!isValid)
            {
                Autodesk.Windows.TaskDialog taskDialog = Autodesk.Windows.TaskDialog.CreateFromFile(
                    QuadatorTaskDialogs.Source(),
                    "CUI.ImageNameInvalid",
                    null);
                taskDialog.Show(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle);
            }
            return isValid;
        }

        #endregion
    }

    /// <summary>
    /// File picker for image properties limited to bitmap-family files.
    /// </summary>
    public class ImageFileNameEditor : FileNameEditor
    {
        //needed for the initialdialog
        static bool initDialog = true;
    
        protected override void InitializeDialog(OpenFileDialog openFileDialog)
        {
            // The filter shows .bmp, .rle and .dib files; all three use the bitmap format.
            openFileDialog.Filter = "BMP(*.bmp,*.rle,*.dib)|*.BMP;*.RLE;*.DIB";
            openFileDialog.Title = LocalResources.GetString("DLG_Get_Image_File_Title");

            // The icon folder is set on every open; the custom icon path below only replaces it on
            // the first dialog of the process.
            openFileDialog.InitialDirectory = Autodesk.AutoCAD.Internal.Utils.IconFilePath();
            // initDialog is static, so after the first dialog every instance skips the preference
            // lookup, and later dialogs start in the default icon folder.
            if (initDialog)
            {
                Autodesk.AutoCAD.Interop.QuadatorPreferences quadatorPreferences =
                    (Autodesk.AutoCAD.Interop.QuadatorPreferences)Autodesk.AutoCAD.ApplicationServices.Application.Preferences;

                // honor the custom icon path from the options
                if (!Util.IsEmpty(quadatorPreferences.Files.CustomIconPath) && "." != quadatorPreferences.Files.CustomIconPath)
                {
                    // Only an icon path that is not empty and not "." replaces the default folder.
                    openFileDialog.InitialDirectory = quadatorPreferences.Files.CustomIconPath;
                }
                initDialog = false;
            }
        }
    }


    /// <summary>
    /// Checks that a ribbon fold panel's resize priority is an int in the inclusive range 0 to
    /// 1000.
    /// </summary>
    internal class RibbonFoldPanelResizePriorityValidator: IValidator
    {
        #region IValidator Members

        bool IValidator.isValid(EventArgs e)
        {
            PropertySpecEventArgs p = e as PropertySpecEventArgs;
            if (p == null)
            {
                return false;
            }
            try
            {
                // A non-int value makes the cast throw, and the catch turns that into false.
                // Example: 1000 passes, 1001 and -1 fail.
                int priority = (int)p.Value;
                // range of valid value should be   0 <= priority <= 1000 
                return (priority >= 0 && priority <= 1000);
            }
            catch
            {
                return false;
            }
        }

        #endregion
    }

}
