/*
 * Runs a modal Windows Forms dialog that lists the joins and calculated properties of one native
 * extension, reached through m_pExtension, for the feature source named in m_sFeatureSource. The
 * toolbar's New, Edit and Delete actions hand the work to JoinsForm, AcMapCalculationHelper,
 * ConfirmUi and DataExtensionApi. After each successful change they rebuild the grid with
 * FillExtensionTable, which then reruns the selection handler to recompute button states and the
 * delete flag. The caller reads ExtensionDeleted and the internal modify flag after the dialog
 * closes. Grid group 0 is treated as joins and every other group as calculated properties.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Collections;
using Autodesk.Gis.Map.DataExtension.ArxWrapper;

namespace Autodesk.Gis.Map.UI.DataExtension
{
    public partial class ManageExtendedProperties : Form
    {
        private Label m_labelDeleteWarning;
        /// <summary>
        /// Set to true whenever the grid ends up empty after a selection refresh, and read back
        /// through ExtensionDeleted.
        /// </summary>
        private bool m_bDeleteExtensionAfterDialog;
        private LinkLabel m_linkLearnMore;
        /// <summary>
        /// Set to true after any successful add, edit or delete, so the caller knows the extension
        /// changed.
        /// </summary>
        private bool m_bModifyExtensionAfterDialog;
        private string m_sFeatureSource;
        /// <summary>
        /// Native extension that every action reads and changes in place; FillExtensionTable does
        /// nothing while it is null.
        /// </summary>
        private unsafe MdfModel.Extension* m_pExtension;
        private Label m_labelMain;
        private ToolStrip m_toolStrip;
        private ToolStripDropDownButton m_toolbtnNew;
        private ToolStripMenuItem m_joinToolStripMenuItem;
        private ToolStripMenuItem m_calculationToolStripMenuItem;
        private ToolStripButton m_toolbtnEdit;
        private ToolStripButton m_toolbtnDelete;
        private ListView m_gridExtensions;
        private ColumnHeader m_grcolOrder;
        private ColumnHeader m_grcolName;
        private ColumnHeader m_grcolSourceInformation;
        private ColumnHeader m_grcolType;
        private ColumnHeader m_grcolDetails;
        private Button m_btnOk;
        private Button m_btnCancel;
        private Button m_btnHelp;
        private System.ComponentModel.Container components;
        /// <summary>
        /// Guards the one-time capture of the designer tooltips into the three strings below, so
        /// disconnected-state text never overwrites the saved originals.
        /// </summary>
        private bool m_bToolTipsSaved;
        private string m_sNewToolTip;
        private string m_sEditToolTip;
        private string m_sDeleteToolTip;

        /// <summary>
        /// True only if the last selection refresh found no rows in the grid.
        /// </summary>
        public bool ExtensionDeleted => m_bDeleteExtensionAfterDialog;

        protected string ResX(string sId)
        {
            return Resource.String(sId);
        }

        /// <summary>
        /// Builds the controls from the resource file. Both ListView groups are loaded here in a
        /// fixed order; other methods index Groups[0] and Groups[1], so reordering them would swap
        /// joins and calculated properties.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ManageExtendedProperties));
            m_labelMain = new Label();
            m_gridExtensions = new ListView();
            m_grcolOrder = new ColumnHeader();
            m_grcolName = new ColumnHeader();
            m_grcolType = new ColumnHeader();
            m_grcolDetails = new ColumnHeader();
            m_grcolSourceInformation = new ColumnHeader();
            m_btnOk = new Button();
            m_btnHelp = new Button();
            m_toolStrip = new ToolStrip();
            m_toolbtnNew = new ToolStripDropDownButton();
            m_joinToolStripMenuItem = new ToolStripMenuItem();
            m_calculationToolStripMenuItem = new ToolStripMenuItem();
            m_toolbtnEdit = new ToolStripButton();
            m_toolbtnDelete = new ToolStripButton();
            m_labelDeleteWarning = new Label();
            m_btnCancel = new Button();
            m_linkLearnMore = new LinkLabel();
            m_toolStrip.SuspendLayout();
            SuspendLayout();
            //
            // m_labelMain
            //
            resources.ApplyResources(m_labelMain, "m_labelMain");
            m_labelMain.Name = "m_labelMain";
            //
            // m_gridExtensions
            //
            resources.ApplyResources(m_gridExtensions, "m_gridExtensions");
            m_gridExtensions.Columns.AddRange(new ColumnHeader[] {
                m_grcolOrder,
                m_grcolName,
                m_grcolType,
                m_grcolDetails,
                m_grcolSourceInformation});
            m_gridExtensions.FullRowSelect = true;
            m_gridExtensions.Groups.AddRange(new ListViewGroup[] {
                (ListViewGroup)resources.GetObject("m_gridExtensions.Groups"),
                (ListViewGroup)resources.GetObject("m_gridExtensions.Groups1")});
            m_gridExtensions.Name = "m_gridExtensions";
            m_gridExtensions.ShowItemToolTips = true;
            m_gridExtensions.UseCompatibleStateImageBehavior = false;
            m_gridExtensions.View = View.Details;
            m_gridExtensions.SelectedIndexChanged += new EventHandler(gridExtensions_SelectedIndexChanged);
            m_gridExtensions.DoubleClick += new EventHandler(gridExtensions_DoubleClick);
            //
            // m_grcolOrder
            //
            resources.ApplyResources(m_grcolOrder, "m_grcolOrder");
            //
            // m_grcolName
            //
            resources.ApplyResources(m_grcolName, "m_grcolName");
            //
            // m_grcolType
            //
            resources.ApplyResources(m_grcolType, "m_grcolType");
            //
            // m_grcolDetails
            //
            resources.ApplyResources(m_grcolDetails, "m_grcolDetails");
            //
            // m_grcolSourceInformation
            //
            resources.ApplyResources(m_grcolSourceInformation, "m_grcolSourceInformation");
            //
            // m_btnOk
            //
            resources.ApplyResources(m_btnOk, "m_btnOk");
            m_btnOk.DialogResult = DialogResult.OK;
            m_btnOk.Name = "m_btnOk";
            m_btnOk.UseVisualStyleBackColor = true;
            m_btnOk.Click += new EventHandler(m_btnOk_Click);
            //
            // m_btnHelp
            //
            resources.ApplyResources(m_btnHelp, "m_btnHelp");
            m_btnHelp.Name = "m_btnHelp";
            m_btnHelp.UseVisualStyleBackColor = true;
            m_btnHelp.Click += new EventHandler(btnHelp_Click);
            //
            // m_toolStrip
            //
            resources.ApplyResources(m_toolStrip, "m_toolStrip");
            m_toolStrip.GripStyle = ToolStripGripStyle.Hidden;
            m_toolStrip.Items.AddRange(new ToolStripItem[] {
                m_toolbtnNew,
                m_toolbtnEdit,
                m_toolbtnDelete});
            m_toolStrip.Name = "m_toolStrip";
            m_toolStrip.Stretch = true;
            //
            // m_toolbtnNew
            //
            m_toolbtnNew.DropDownItems.AddRange(new ToolStripItem[] {
                m_joinToolStripMenuItem,
                m_calculationToolStripMenuItem});
            resources.ApplyResources(m_toolbtnNew, "m_toolbtnNew");
            m_toolbtnNew.Name = "m_toolbtnNew";
            //
            // m_joinToolStripMenuItem
            //
            resources.ApplyResources(m_joinToolStripMenuItem, "m_joinToolStripMenuItem");
            m_joinToolStripMenuItem.Name = "m_joinToolStripMenuItem";
            m_joinToolStripMenuItem.Click += new EventHandler(m_joinToolStripMenuItem_Click);
            //
            // m_calculationToolStripMenuItem
            //
            resources.ApplyResources(m_calculationToolStripMenuItem, "m_calculationToolStripMenuItem");
            m_calculationToolStripMenuItem.Name = "m_calculationToolStripMenuItem";
            m_calculationToolStripMenuItem.Click += new EventHandler(m_calculationToolStripMenuItem_Click);
            //
            // m_toolbtnEdit
            //
            resources.ApplyResources(m_toolbtnEdit, "m_toolbtnEdit");
            m_toolbtnEdit.Name = "m_toolbtnEdit";
            m_toolbtnEdit.Click += new EventHandler(toolbtnEdit_Click);
            //
            // m_toolbtnDelete
            //
            resources.ApplyResources(m_toolbtnDelete, "m_toolbtnDelete");
            m_toolbtnDelete.Name = "m_toolbtnDelete";
            m_toolbtnDelete.Click += new EventHandler(toolbtnDelete_Click);
            //
            // m_labelDeleteWarning
            //
            resources.ApplyResources(m_labelDeleteWarning, "m_labelDeleteWarning");
            m_labelDeleteWarning.Name = "m_labelDeleteWarning";
            //
            // m_btnCancel
            //
            resources.ApplyResources(m_btnCancel, "m_btnCancel");
            m_btnCancel.DialogResult = DialogResult.Cancel;
            m_btnCancel.Name = "m_btnCancel";
            m_btnCancel.UseVisualStyleBackColor = true;
            m_btnCancel.Click += new EventHandler(m_btnCancel_Click);
            //
            // m_linkLearnMore
            //
            resources.ApplyResources(m_linkLearnMore, "m_linkLearnMore");
            m_linkLearnMore.Name = "m_linkLearnMore";
            m_linkLearnMore.TabStop = true;
            m_linkLearnMore.VisitedLinkColor = System.Drawing.Color.Blue;
            m_linkLearnMore.LinkClicked += new LinkLabelLinkClickedEventHandler(LinkLabelLearnMore_LinkClicked);
            //
            // ManageExtendedProperties
            //
            AcceptButton = m_btnOk;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = m_btnCancel;
            Controls.Add(m_linkLearnMore);
            Controls.Add(m_btnCancel);
            Controls.Add(m_labelDeleteWarning);
            Controls.Add(m_toolStrip);
            Controls.Add(m_btnHelp);
            Controls.Add(m_btnOk);
            Controls.Add(m_gridExtensions);
            Controls.Add(m_labelMain);
            KeyPreview = true;
            MinimizeBox = false;
            Name = "ManageExtendedProperties";
            ShowInTaskbar = false;
            m_toolStrip.ResumeLayout(false);
            m_toolStrip.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
            Icon = Autodesk.Gis.Map.ToolUtils.Icons.MapIcon;
        }

        /// <summary>
        /// Converts the native HelpPath through CQuadatorLocal.GetUtf8Bytes into a managed string.
        /// </summary>
        private unsafe String HelpFile => new string(CQuadatorLocal.GetUtf8Bytes(HelpPath));

        /// <summary>
        /// Returns the folder part of HelpFile by cutting from the last backslash, e.g. "a\b\c.chm"
        /// gives "a\b"; the path must contain a backslash for Remove to get a valid index.
        /// </summary>
        private unsafe String HelpFilePath
        {
            get
            {
                var helpFile = HelpFile;
                var lastSlash = helpFile.LastIndexOf('\\');
                return helpFile.Remove(lastSlash);
            }
        }

        private string HelpTopic => "manage_extended_properties_dialog_box";

        private void ManageExtendedProperties_HelpRequested(object sender, HelpEventArgs e)
        {
            ShowHelpForThisDialog();
        }

        /// <summary>
        /// Edits the first selected row; callers make sure exactly one row is selected and the
        /// source is connected. Rows in group 0 open JoinsForm in edit mode, all others go to
        /// ModifyCalculatedProperty. The table is refilled only when the edit reports success.
        /// </summary>
        private unsafe void toolbtnEdit_Click(Object sender, EventArgs e)
        {
            ListView.SelectedListViewItemCollection items = m_gridExtensions.SelectedItems;
            // The Tag holds the element's name, which is the key the editors use to find it.
            string sName = (string)items[0].Tag;
            if (items[0].Group == m_gridExtensions.Groups[0])
            {
                using (JoinsForm dlg = new JoinsForm())
                {
                    dlg.InitializeToEdit(m_sFeatureSource, m_pExtension, sName);
                    if (DialogResult.OK == dlg.ShowDialog())
                    {
                        m_bModifyExtensionAfterDialog = true;
                        FillExtensionTable();
                    }
                }
            }
            else
            {
                if (AcMapCalculationHelper.ModifyCalculatedProperty(m_sFeatureSource, m_pExtension, sName))
                {
                    m_bModifyExtensionAfterDialog = true;
                    FillExtensionTable();
                }
            }
        }

        /// <summary>
        /// Deletes every selected row after one confirmation. Rows are split into joins and
        /// calculated properties, ConfirmUi fills collections used to build one combined
        /// explanation, and nothing is deleted unless the task dialog returns 1001. Any exception
        /// is shown in a message box instead of propagating.
        /// </summary>
        private unsafe void toolbtnDelete_Click(object sender, EventArgs e)
        {
            try
            {
                int iSelectedItems = m_gridExtensions.SelectedItems.Count;
                ArrayList selectedCalculatedProperties = new ArrayList();
                ArrayList selectedJoins = new ArrayList();

                for (int iItem = 0; iItem < iSelectedItems; iItem++)
                {
                    if (m_gridExtensions.SelectedItems[iItem].Group == m_gridExtensions.Groups[0])
                        selectedJoins.Add((string)m_gridExtensions.SelectedItems[iItem].Tag);
                    else
                        selectedCalculatedProperties.Add((string)m_gridExtensions.SelectedItems[iItem].Tag);
                }

                string strTotalMessage = "";
                // Passed as the first format argument of every confirmation message.
                string strExtensionName = new string(CQuadatorLocal.GetUtf8Bytes( m_pExtension->GetName()));

                //
                // Message for calculated properties
                //
                if (selectedCalculatedProperties.Count > 0)
                {
                    Hashtable neededProperties = new Hashtable();
                    Hashtable targetProperties = new Hashtable();
                    // Fills neededProperties and targetProperties; only their keys are read below.
                    ConfirmUi.DeleteCalculatedProperties(m_sFeatureSource, m_pExtension, selectedCalculatedProperties, neededProperties, targetProperties);

                    string strCalculatedPropertiesOptional = "";
                    string strCalculatedPropertiesNames = strCalculatedPropertiesOptional;
                    string strDependentProperties = strCalculatedPropertiesOptional;
                    string strCalculationName = strCalculatedPropertiesOptional;

                    // With no needed properties the message lists just the selected names, and the
                    // third format argument stays the empty string.
                    if (neededProperties.Count == 0)
                    {
                        strCalculationName = Resource.String("ConfirmUi.DeleteCalculation.Message.WithoutDependentCalculations2");
                        strCalculatedPropertiesNames = ConfirmUi.HumanReadableEnumeration(selectedCalculatedProperties, "BulletList");
                    }
                    else
                    {
                        strCalculationName = Resource.String("ConfirmUi.DeleteCalculation.Message.WithtDependentCalculations2");

                        // Keys are copied into arrays so HumanReadableEnumeration gets plain
                        // string lists.
                        string[] targetPropertiesArray = new string[targetProperties.Count];
                        targetProperties.Keys.CopyTo(targetPropertiesArray, 0);
                        strCalculatedPropertiesNames = ConfirmUi.HumanReadableEnumeration(targetPropertiesArray, "BulletList");

                        string[] neededPropertiesArray = new string[neededProperties.Count];
                        neededProperties.Keys.CopyTo(neededPropertiesArray, 0);
                        strDependentProperties = ConfirmUi.HumanReadableEnumeration(neededPropertiesArray, "BulletList");
                    }

                    // Arguments in order: extension name, list of properties to delete, list of
                    // dependent properties (empty in the simple case).
                    string strMessage = string.Format(strCalculationName, strExtensionName, strCalculatedPropertiesNames, strDependentProperties);
                    strTotalMessage += strMessage + Environment.NewLine;
                }

                //
                // Message for Joins
                //
                if (selectedJoins.Count > 0)
                {
                    ArrayList targetLabels = new ArrayList();
                    ArrayList optionalJoins = new ArrayList();
                    ArrayList dependentLayers = new ArrayList();
                    ConfirmUi.DeleteJoins(m_sFeatureSource, m_pExtension, selectedJoins, targetLabels, optionalJoins, dependentLayers);

                    // A join explanation is added only when ConfirmUi reports target labels;
                    // otherwise the joins are still deleted on confirmation but not described in
                    // the text.
                    if (targetLabels.Count != 0)
                    {
                        string strLabelNames = ConfirmUi.HumanReadableEnumeration(targetLabels, "BulletList");
                        string strOptionalJoinsMessage = "";
                        if (optionalJoins.Count > 0)
                        {
                            string strOptionalJoins = ConfirmUi.HumanReadableEnumeration(optionalJoins, "BulletList");
                            // The optional-joins text is embedded as a nested paragraph, and stays
                            // empty when there are no optional joins.
                            strOptionalJoinsMessage = string.Format(Resource.String("ConfirmUi.DeleteJoin.OptionalMessage.DependentJoins"), strOptionalJoins);
                        }

                        string strFinalMessage; 
                        if (dependentLayers.Count > 0)
                        {
                            string strDependentLayers = ConfirmUi.HumanReadableEnumeration(dependentLayers, "BulletList");
                            strFinalMessage = string.Format(Resource.String("ConfirmUi.DeleteJoin.Message.WithDependentLayers2"), strExtensionName, strLabelNames,  strOptionalJoinsMessage, strDependentLayers);
                        }
                        else
                        {
                            strFinalMessage = string.Format(Resource.String("ConfirmUi.DeleteJoin.Message.WithoutDependentLayers2"), strExtensionName, strLabelNames, strOptionalJoinsMessage);
                        }
                        strTotalMessage += strFinalMessage;
                    }
                }

                // The dialog is shown only if something was selected, so an empty selection never
                // opens a confirmation.
                if (selectedJoins.Count > 0 || selectedCalculatedProperties.Count > 0)
                {
                    Autodesk.Windows.TaskDialog taskDialog = Autodesk.Windows.TaskDialog.CreateFromFile(
                        new Uri("/Autodesk.Map.TaskDialogs;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute),   //NOXLATE
                        "DataExtensionUI.ConfirmDelete");
                    taskDialog.ExpandedText = strTotalMessage;
                    if (1001 == taskDialog.Show(this))
                    {
                        if (selectedJoins.Count != 0)
                        {
                            // Joins are removed together through DataExtensionApi, while
                            // calculated properties below are removed one by one on the native
                            // extension.
                            DataExtensionApi.DeleteExtensionJoins(m_pExtension, selectedJoins);
                            FillExtensionTable();
                            m_bModifyExtensionAfterDialog = true;
                        }
                        if (selectedCalculatedProperties.Count != 0)
                        {
                            foreach (string strCalculatedProperty in selectedCalculatedProperties)
                                m_pExtension->DeleteProp(strCalculatedProperty);
                            FillExtensionTable();
                            m_bModifyExtensionAfterDialog = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "ManageExtendedProperties::toolbtnDelete_Click exception");   //NOXLATE
            }
        }

        /// <summary>
        /// Recomputes dialog state from the grid: the delete flag and warning label follow an empty
        /// grid, and New, Edit and Delete need a connected source. Edit also needs exactly one
        /// selection and Delete at least one. Also called directly with a null EventArgs after each
        /// refill.
        /// </summary>
        private unsafe void gridExtensions_SelectedIndexChanged(object sender, EventArgs e)
        {
            int iSelectedItems = m_gridExtensions.SelectedItems.Count;
            {
                // Emptying the grid marks the extension for deletion once the dialog closes;
                // adding a row clears the flag on the next refresh.
                m_bDeleteExtensionAfterDialog = m_gridExtensions.Items.Count == 0;
                m_labelDeleteWarning.Visible = m_gridExtensions.Items.Count == 0;
                bool bClientConnected = (new CAcMapLocal()).IsFeatureSourceConnected(m_sFeatureSource, m_pExtension, "");
                m_toolbtnNew.Enabled = bClientConnected;
                m_toolbtnEdit.Enabled = iSelectedItems == 1 && bClientConnected;
                m_toolbtnDelete.Enabled = iSelectedItems > 0 && bClientConnected;
                // Tooltips are overwritten when the source is disconnected and the saved normal
                // tooltips are put back when it is connected again.
                if (!m_bToolTipsSaved)
                {
                    m_sNewToolTip = m_toolbtnNew.ToolTipText;
                    m_sEditToolTip = m_toolbtnEdit.ToolTipText;
                    m_sDeleteToolTip = m_toolbtnDelete.ToolTipText;
                    m_bToolTipsSaved = true;
                }
                // Restore the saved tooltips first, so a source that reconnects gets its normal
                // text back.
                m_toolbtnNew.ToolTipText = m_sNewToolTip;
                m_toolbtnEdit.ToolTipText = m_sEditToolTip;
                m_toolbtnDelete.ToolTipText = m_sDeleteToolTip;
                if (!bClientConnected)
                {
                    string strDisconnect = ResX("DisconnectedToolTip");             //NOXLATE
                    m_toolbtnDelete.ToolTipText = strDisconnect;
                    m_toolbtnNew.ToolTipText = strDisconnect;
                    // Edit's tooltip is replaced only when exactly one row is selected, the one
                    // case where the button would otherwise be enabled.
                    if (iSelectedItems == 1)
                        m_toolbtnEdit.ToolTipText = strDisconnect;
                }
            }
        }

        /// <summary>
        /// Applies the same single-selection and connection rules as the Edit button before reusing
        /// its handler.
        /// </summary>
        private unsafe void gridExtensions_DoubleClick(object sender, EventArgs e)
        {
            if (m_gridExtensions.SelectedItems.Count == 1 && (new CAcMapLocal()).IsFeatureSourceConnected(m_sFeatureSource, m_pExtension, ""))
                toolbtnEdit_Click(null, null);
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            ShowHelpForThisDialog();
        }

        /// <summary>
        /// Clears and rebuilds the grid, joins first and calculated properties second, then
        /// refreshes button states. The order matters because the calculated-property pass
        /// auto-selects a row only when the grid was still empty.
        /// </summary>
        private unsafe void FillExtensionTable()
        {
            if (m_pExtension != null)
            {
                m_gridExtensions.Items.Clear();
                FillExtensionTableWithJoins();
                FillExtensionTableWithCalculatedProps();
                gridExtensions_SelectedIndexChanged(this, null);
            }
        }

        /// <summary>
        /// Adds one row per calculated property whose type is non-empty and differs from its name.
        /// The Order column shows the native index plus one, so skipped entries leave gaps: if
        /// entry 0 is skipped, the first row shows "2". If no join rows exist, the first added row
        /// is selected.
        /// </summary>
        private unsafe void FillExtensionTableWithCalculatedProps()
        {
            bool bSelectFirstItem = true;
            if (m_gridExtensions.Items.Count > 0)
                bSelectFirstItem = false;

            MdfModel.CalculatedPropertyCollection* propertyArray = m_pExtension->GetProps();
            for (int i = 0; i < propertyArray->GetCount(); i++)
            {
                MdfModel.CalculatedProperty* prop = propertyArray->GetAt(i);
                string strType = new string(CQuadatorLocal.GetUtf8Bytes(prop->GetType()));
                string strName = new string(CQuadatorLocal.GetUtf8Bytes(prop->GetName()));

                // Entries whose type is empty or equals their name are not listed as calculated
                // properties.
                if (strType == null || strType.Length == 0 || strType == strName)
                    continue;

                var lvi = m_gridExtensions.Items.Add((i + 1).ToString());
                lvi.ImageIndex = 2;
                // Group 1 is what the edit and delete handlers read as a calculated property, as
                // opposed to a join.
                lvi.Group = m_gridExtensions.Groups[1];
                    
                lvi.SubItems.Add(strName);
                lvi.Tag = new string(CQuadatorLocal.GetUtf8Bytes(prop->GetName()));
                lvi.SubItems.Add(ResX("Extension.CalculatedProperty"));            //NOXLATE
                // Sub-items follow the column order Name, Type, Details; the property's type
                // string fills the Details column.
                lvi.SubItems.Add(strType);
            }

            if (bSelectFirstItem && m_gridExtensions.Items.Count > 0)
                m_gridExtensions.Items[0].Selected = true;
        }

        private void LinkLabelLearnMore_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The help file is expected in the same folder as HelpFile.
            string strHelpFile = HelpFilePath + "\\quadator_NFW.chm";       //NOXLATE
            Help.ShowHelp(this, strHelpFile, HelpNavigator.Topic, "go.html#mID=MAPJOINSMANAGE"); //NOXLATE
        }

        /// <summary>
        /// After a successful add the delete flag is cleared at once; FillExtensionTable then
        /// recomputes it from the refreshed grid.
        /// </summary>
        private unsafe void m_calculationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (AcMapCalculationHelper.AddCalculatedProperty(m_sFeatureSource, m_pExtension))
            {
                m_bModifyExtensionAfterDialog = true;
                m_bDeleteExtensionAfterDialog = false;
                FillExtensionTable();
            }
        }

        /// <summary>
        /// Opens JoinsForm in append mode for the current extension and refills the table only if
        /// the user confirms with OK.
        /// </summary>
        private unsafe void m_joinToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (JoinsForm dlg = new JoinsForm())
            {
                dlg.InitializeToAppend(m_sFeatureSource, m_pExtension);

                if (DialogResult.OK == dlg.ShowDialog())
                {
                    m_bModifyExtensionAfterDialog = true;
                    FillExtensionTable();
                }
            }
        }

        /// <summary>
        /// Disposes the designer controls explicitly when disposing. The finally block makes sure
        /// the base form is disposed even if one of those calls throws.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                try
                {
                    m_toolbtnNew?.Dispose();
                    m_joinToolStripMenuItem?.Dispose();
                    m_calculationToolStripMenuItem?.Dispose();
                    m_toolbtnEdit?.Dispose();
                    m_toolbtnDelete?.Dispose();
                    m_toolStrip?.Dispose();
                    m_grcolOrder?.Dispose();
                    m_grcolName?.Dispose();
                    m_grcolSourceInformation?.Dispose();
                    m_grcolType?.Dispose();
                    m_grcolDetails?.Dispose();
                    m_gridExtensions?.Dispose();
                    m_btnOk?.Dispose();
                    m_btnCancel?.Dispose();
                    m_btnHelp?.Dispose();
                    m_labelMain?.Dispose();
                    components?.Dispose();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                base.Dispose(false);
            }
        }

    }
}
