namespace Autodesk.Gis.Map.DataGrid.UI
{
    partial class GridForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        private void ReleaseResources()
        {

            UnRegisterIdle(this);
            
            // Free managed resources
            if (components != null)
            {
                components.Dispose();
            }
            if (null != m_rDataView)
            {
                System.IDisposable obj = m_rDataView as System.IDisposable;
                if (null != obj)
                {
                    obj.Dispose();
                }
            }
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GridForm));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.dataGridView = new Autodesk.Gis.Map.DataGrid.UI.DataGridViewEx();
            this.toolStripTop = new Autodesk.Gis.Map.DataGrid.UI.ToolStripEx();
            this.toolStripBottom = new Autodesk.Gis.Map.DataGrid.UI.ToolStripEx();
            this.toolStripLabelData = new System.Windows.Forms.ToolStripLabel();
            this.toolStripComboBox = new System.Windows.Forms.ToolStripComboBox();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButtonZoomTo = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonScrollTo = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButtonHelp = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripSplitButtonOptions = new System.Windows.Forms.ToolStripSplitButton();
            this.exportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectNoneToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.zoomToToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.firstToolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.createExtendedPropertiesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.manageExtendedPropertiesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.createCalculationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.manageCalculationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showInMapExplorerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.splitMergeRulesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.secondToolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.thirdToolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.helpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripComboBoxFind = new System.Windows.Forms.ToolStripComboBox();
            this.toolStripLabelFind = new System.Windows.Forms.ToolStripLabel();
            this.toolStripButtonFind = new System.Windows.Forms.ToolStripButton();
            this.toolStripLabelSearchSelect = new System.Windows.Forms.ToolStripLabel();
            this.toolStripLabelRow = new System.Windows.Forms.ToolStripLabel();
            this.toolStripTextBoxRow = new System.Windows.Forms.ToolStripTextBox();
            this.toolStripLabelTotalRows = new System.Windows.Forms.ToolStripLabel();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripLabelNbSelected = new System.Windows.Forms.ToolStripLabel();
            this.contextMenuDataGridCell = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.cutCellContexMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.copyCellContexMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pasteCellContexMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.editCellContexMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.zoomtoCellContexMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.helpCellContexMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuDataGridRow = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.exportRowContextMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectRowContextMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectAllRowContextMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectNoneRowContextMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.zoomToRowContextMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.helpRowContextMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.imageListFilter = new System.Windows.Forms.ImageList(this.components);
            this.contextMenuCalculationOption = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.contextCalculationEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.contextCalculationDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.contextCalculationAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.createPointRowMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.createCoGoPointRowMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.removePointRowMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deletePointRowMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            this.copyPointRowMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pastePointRowMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator9 = new System.Windows.Forms.ToolStripSeparator();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView)).BeginInit();
            this.toolStripTop.SuspendLayout();
            this.toolStripBottom.SuspendLayout();
            this.contextMenuDataGridCell.SuspendLayout();
            this.contextMenuDataGridRow.SuspendLayout();
            this.contextMenuCalculationOption.SuspendLayout();
            this.SuspendLayout();
            // 
            // dataGridView
            // 
            resources.ApplyResources(this.dataGridView, "dataGridView");
            this.dataGridView.AllowUserToAddRows = false;
            this.dataGridView.AllowUserToDeleteRows = false;
            this.dataGridView.AllowUserToOrderColumns = true;
            this.dataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            this.dataGridView.BackgroundColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView.EnableHeadersVisualStyles = false;
            this.dataGridView.Name = "dataGridView";
            m_pToolTip = null;

            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.AppWorkspace;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView.RowHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridView.RowsDefaultCellStyle.BackColor = System.Drawing.SystemColors.Window;
            this.dataGridView.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.SystemColors.ControlLight;
            this.dataGridView.VirtualMode = true;
            this.dataGridView.ColumnHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridView_ColumnHeaderMouseClick);
            this.dataGridView.CellValueNeeded += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.dataGridView_CellValueNeeded);
            this.dataGridView.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dataGridView_CellBeginEdit);
            this.dataGridView.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dataGridView_CellFormatting);
            this.dataGridView.CellContextMenuStripNeeded += new System.Windows.Forms.DataGridViewCellContextMenuStripNeededEventHandler(this.dataGridView_CellContextMenuStripNeeded);
            this.dataGridView.RowPostPaint += new System.Windows.Forms.DataGridViewRowPostPaintEventHandler(this.dataGridView_RowPostPaint);
            this.dataGridView.RowContextMenuStripNeeded += new System.Windows.Forms.DataGridViewRowContextMenuStripNeededEventHandler(this.dataGridView_RowContextMenuStripNeeded);
            this.dataGridView.CellValuePushed += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.dataGridView_CellValuePushed);
            this.dataGridView.SelectionChanged += new System.EventHandler(this.dataGridView_SelectionChanged);
            this.dataGridView.CurrentCellChanged += new System.EventHandler(this.dataGridView_CurrentCellChanged);
            this.dataGridView.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridView_CellMouseDown);
            this.dataGridView.TopLeftHeaderCellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridView_TopLeftHeaderCellMouseDown);
            this.dataGridView.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dataGridView_KeyDown);
            this.dataGridView.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.dataGridView_EditingControlShowing);
            this.dataGridView.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dataGridView_DataError);
            this.dataGridView.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.dataGridView_CellPainting);
            this.dataGridView.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dataGridView_CellValidation);
            this.dataGridView.CellLeave += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_CellLeave);
            this.dataGridView.CellMouseEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_CellMouseEnter);
            this.dataGridView.CellMouseLeave += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_CellMouseLeave);
            this.dataGridView.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView_CellContentClick);
            this.dataGridView.MouseLeave += new System.EventHandler(this.dataGridView_MouseLeave);
            this.dataGridView.RowHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridView_RowHeaderMouseClick);
            // 
            // toolStripLabelData
            // 
            this.toolStripLabelData.Name = "toolStripLabelData";
            resources.ApplyResources(this.toolStripLabelData, "toolStripLabelData");
            // 
            // toolStripComboBox
            // 
            this.toolStripComboBox.Name = "toolStripComboBoxData";
            resources.ApplyResources(this.toolStripComboBox, "toolStripComboBoxData");
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // toolStripButtonZoomTo
            // 
            resources.ApplyResources(this.toolStripButtonZoomTo, "toolStripButtonZoomTo");
            this.toolStripButtonZoomTo.Margin = new System.Windows.Forms.Padding(1, 1, 1, 2);
            this.toolStripButtonZoomTo.CheckOnClick = true;
            this.toolStripButtonZoomTo.Checked = true;
            this.toolStripButtonZoomTo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText;
            this.toolStripButtonZoomTo.Name = "toolStripButtonZoomTo";
            this.toolStripButtonZoomTo.CheckedChanged += new System.EventHandler(this.toolStripButtonZoomTo_CheckedChanged);
            this.toolStripButtonZoomTo.Image = GetResIcon("auto_zoom").ToBitmap();
            // 
            // toolStripButtonScrollTo
            // 
            resources.ApplyResources(this.toolStripButtonScrollTo, "toolStripButtonScrollTo");
            this.toolStripButtonScrollTo.Margin = new System.Windows.Forms.Padding(1, 1, 0, 2);
            this.toolStripButtonScrollTo.CheckOnClick = true;
            this.toolStripButtonScrollTo.Checked = true;
            this.toolStripButtonScrollTo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText;
            this.toolStripButtonScrollTo.Name = "toolStripButtonScrollTo";
            this.toolStripButtonScrollTo.CheckedChanged += new System.EventHandler(this.toolStripButtonScrollTo_CheckedChanged);
            this.toolStripButtonScrollTo.Image = GetResIcon("auto_scroll").ToBitmap();
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // toolStripButtonHelp
            // 
            resources.ApplyResources(this.toolStripButtonHelp, "toolStripButtonHelp");
            this.toolStripButtonHelp.Margin = new System.Windows.Forms.Padding(5, 1, 0, 2);
            this.toolStripButtonHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButtonHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripButtonHelp.Name = "toolStripButtonHelp";
            this.toolStripButtonHelp.Click += new System.EventHandler(this.toolStripButtonHelp_Click);
            this.toolStripButtonHelp.Image = GetResIcon("Help").ToBitmap();
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            this.toolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            // 
            // toolStripSplitButtonOptions
            // 
            this.toolStripSplitButtonOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripSplitButtonOptions.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.exportToolStripMenuItem,
            this.selectAllToolStripMenuItem,
            this.selectNoneToolStripMenuItem,
            this.zoomToToolStripMenuItem,
            this.firstToolStripSeparator,
            this.createExtendedPropertiesToolStripMenuItem,
            this.manageExtendedPropertiesToolStripMenuItem,
            this.createCalculationToolStripMenuItem,
            this.manageCalculationToolStripMenuItem,
            this.showInMapExplorerToolStripMenuItem,
            this.secondToolStripSeparator,
            this.splitMergeRulesToolStripMenuItem,
            this.thirdToolStripSeparator,
            this.helpToolStripMenuItem});
            this.toolStripSplitButtonOptions.DropDownOpening += new System.EventHandler(this.toolStripSplitButtonOptions_Opening);
            resources.ApplyResources(this.toolStripSplitButtonOptions, "toolStripSplitButtonOptions");
            this.toolStripSplitButtonOptions.Margin = new System.Windows.Forms.Padding(2, 1, 0, 2);
            this.toolStripSplitButtonOptions.Name = "toolStripSplitButtonOptions";
            // 
            // exportToolStripMenuItem
            // 
            this.exportToolStripMenuItem.Name = "exportToolStripMenuItem";
            resources.ApplyResources(this.exportToolStripMenuItem, "exportToolStripMenuItem");
            this.exportToolStripMenuItem.Click += new System.EventHandler(this.exportToolStripMenuItem_Click);
            this.exportToolStripMenuItem.Image = GetResIcon("MenuExport").ToBitmap();
            // 
            // selectAllToolStripMenuItem
            // 
            this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            resources.ApplyResources(this.selectAllToolStripMenuItem, "selectAllToolStripMenuItem");
            this.selectAllToolStripMenuItem.Click += new System.EventHandler(this.selectAllToolStripMenuItem_Click);
            // 
            // selectNoneToolStripMenuItem
            // 
            this.selectNoneToolStripMenuItem.Name = "selectNoneToolStripMenuItem";
            resources.ApplyResources(this.selectNoneToolStripMenuItem, "selectNoneToolStripMenuItem");
            this.selectNoneToolStripMenuItem.Click += new System.EventHandler(this.selectNoneToolStripMenuItem_Click);
            // 
            // zoomToToolStripMenuItem
            // 
            this.zoomToToolStripMenuItem.Name = "zoomToToolStripMenuItem";
            resources.ApplyResources(this.zoomToToolStripMenuItem, "zoomToToolStripMenuItem");
            this.zoomToToolStripMenuItem.Click += new System.EventHandler(this.zoomToToolStripMenuItem_Click);
            this.zoomToToolStripMenuItem.Image = GetResIcon("Zoom").ToBitmap();
            // 
            // firstToolStripSeparator
            // 
            this.firstToolStripSeparator.Name = "firstToolStripSeparator";
            resources.ApplyResources(this.firstToolStripSeparator, "firstToolStripSeparator");
            // 
            // createExtendedPropertiesToolStripMenuItem
            // 
            this.createExtendedPropertiesToolStripMenuItem.Name = "createExtendedPropertiesToolStripMenuItem";
            resources.ApplyResources(this.createExtendedPropertiesToolStripMenuItem, "createExtendedPropertiesToolStripMenuItem");
            this.createExtendedPropertiesToolStripMenuItem.Click += new System.EventHandler(this.createExtendedPropertiesToolStripMenuItem_Click);
            this.createExtendedPropertiesToolStripMenuItem.Image = GetResIcon("manage_joins").ToBitmap();
            // 
            // manageExtendedPropertiesToolStripMenuItem
            // 
            this.manageExtendedPropertiesToolStripMenuItem.Name = "manageExtendedPropertiesToolStripMenuItem";
            resources.ApplyResources(this.manageExtendedPropertiesToolStripMenuItem, "manageExtendedPropertiesToolStripMenuItem");
            this.manageExtendedPropertiesToolStripMenuItem.Click += new System.EventHandler(this.manageExtendedPropertiesToolStripMenuItem_Click);
            this.manageExtendedPropertiesToolStripMenuItem.Image = GetResIcon("manage_joins").ToBitmap();
            // 
            // createCalculationToolStripMenuItem
            // 
            this.createCalculationToolStripMenuItem.Name = "createCalculationToolStripMenuItem";
            resources.ApplyResources(this.createCalculationToolStripMenuItem, "createCalculationToolStripMenuItem");
            this.createCalculationToolStripMenuItem.Click += new System.EventHandler(this.createCalculationToolStripMenuItem_Click);
            this.createCalculationToolStripMenuItem.Image = GetResIcon("manage_calculations").ToBitmap();
            // 
            // manageCalculationToolStripMenuItem
            // 
            this.manageCalculationToolStripMenuItem.Name = "manageCalculationToolStripMenuItem";
            resources.ApplyResources(this.manageCalculationToolStripMenuItem, "manageCalculationToolStripMenuItem");
            this.manageCalculationToolStripMenuItem.Click += new System.EventHandler(this.manageCalculationToolStripMenuItem_Click);
            this.manageCalculationToolStripMenuItem.Image = GetResIcon("manage_calculations").ToBitmap();
            // 
            // showInMapExplorerToolStripMenuItem
            // 
            this.showInMapExplorerToolStripMenuItem.Name = "showInMapExplorerToolStripMenuItem";
            resources.ApplyResources(this.showInMapExplorerToolStripMenuItem, "showInMapExplorerToolStripMenuItem");
            this.showInMapExplorerToolStripMenuItem.Click += new System.EventHandler(this.showInMapExplorerToolStripMenuItem_Click);
            // 
            // splitMergeRulesToolStripMenuItem
            // 
            this.splitMergeRulesToolStripMenuItem.Name = "splitMergeRulesToolStripMenuItem";
            resources.ApplyResources(this.splitMergeRulesToolStripMenuItem, "splitMergeRulesToolStripMenuItem");
            this.splitMergeRulesToolStripMenuItem.Click += new System.EventHandler(this.splitMergeRulesToolStripMenuItem_Click);
            // 
            // secondToolStripSeparator
            // 
            this.secondToolStripSeparator.Name = "secondToolStripSeparator";
            resources.ApplyResources(this.secondToolStripSeparator, "secondToolStripSeparator");
            // 
            // thirdToolStripSeparator
            // 
            this.thirdToolStripSeparator.Name = "thirdToolStripSeparator";
            resources.ApplyResources(this.thirdToolStripSeparator, "thirdToolStripSeparator");
            // 
            // helpToolStripMenuItem
            // 
            this.helpToolStripMenuItem.Name = "helpToolStripMenuItem";
            resources.ApplyResources(this.helpToolStripMenuItem, "helpToolStripMenuItem");
            this.helpToolStripMenuItem.Click += new System.EventHandler(this.helpToolStripMenuItem_Click);
            this.helpToolStripMenuItem.Image = GetResIcon("Help").ToBitmap();
            // 
            // toolStripComboBoxFind
            // 
            this.toolStripComboBoxFind.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripComboBoxFind.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(this.toolStripComboBoxFind, "toolStripComboBoxFind");
            this.toolStripComboBoxFind.ForeColor = System.Drawing.SystemColors.WindowText;
            this.toolStripComboBoxFind.Name = "toolStripComboBoxFind";
            this.toolStripComboBoxFind.Paint += new System.Windows.Forms.PaintEventHandler(this.toolStripComboBoxFind_Paint);
            this.toolStripComboBoxFind.KeyDown += new System.Windows.Forms.KeyEventHandler(this.toolStripComboBoxFind_KeyDown);
            this.toolStripComboBoxFind.DropDownClosed += new System.EventHandler(this.toolStripComboBoxFind_DropDownClosed);
            this.toolStripComboBoxFind.TextUpdate += new System.EventHandler(this.toolStripComboBoxFind_TextUpdate);
            this.toolStripComboBoxFind.KeyUp += new System.Windows.Forms.KeyEventHandler(this.toolStripComboBoxFind_KeyUp);
            this.toolStripComboBoxFind.DropDown += new System.EventHandler(this.toolStripComboBoxFind_DropDown);
            // 
            // toolStripLabelFind
            // 
            this.toolStripLabelFind.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripLabelFind.Name = "toolStripLabelFind";
            resources.ApplyResources(this.toolStripLabelFind, "toolStripLabelFind");
            // 
            // toolStripButtonFind
            // 
            this.toolStripButtonFind.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripButtonFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText;
            resources.ApplyResources(this.toolStripButtonFind, "toolStripButtonFind");
            this.toolStripButtonFind.Name = "toolStripButtonFind";
            this.toolStripButtonFind.Click += new System.EventHandler(this.toolStripButtonFind_Click);
            // 
            // toolStripLabelSearchSelect
            // 
            this.toolStripLabelSearchSelect.IsLink = true;
            this.toolStripLabelSearchSelect.Name = "toolStripLabelSearchSelect";
            resources.ApplyResources(this.toolStripLabelSearchSelect, "toolStripLabelSearchSelect");
            this.toolStripLabelSearchSelect.Margin = new System.Windows.Forms.Padding(10, 1, 10, 2);
            this.toolStripLabelSearchSelect.Click += new System.EventHandler(this.toolStripLabelSearchSelect_Click);
            // 
            // toolStripLabelRow
            // 
            this.toolStripLabelRow.Name = "toolStripLabelRow";
            resources.ApplyResources(this.toolStripLabelRow, "toolStripLabelRow");
            // 
            // toolStripTextBoxRow
            // 
            this.toolStripTextBoxRow.Name = "toolStripTextBoxRow";
            resources.ApplyResources(this.toolStripTextBoxRow, "toolStripTextBoxRow");
            this.toolStripTextBoxRow.TextChanged += new System.EventHandler(this.toolStripTextBoxRow_TextChanged);
            // 
            // toolStripLabelTotalRows
            // 
            this.toolStripLabelTotalRows.Name = "toolStripLabelTotalRows";
            resources.ApplyResources(this.toolStripLabelTotalRows, "toolStripLabelTotalRows");
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            resources.ApplyResources(this.toolStripSeparator5, "toolStripSeparator5");
            // 
            // toolStripLabelNbSelected
            // 
            this.toolStripLabelNbSelected.Name = "toolStripLabelNbSelected";
            resources.ApplyResources(this.toolStripLabelNbSelected, "toolStripLabelNbSelected");
            // 
            // toolStripTop
            // 
            this.toolStripTop.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripTop.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.toolStripLabelData,
                this.toolStripComboBox,
                this.toolStripSeparator1,
                this.toolStripButtonZoomTo,
                this.toolStripButtonScrollTo,
                this.toolStripSeparator2,
                this.toolStripButtonHelp,
                this.toolStripSeparator3,
                this.toolStripButtonFind,
                this.toolStripComboBoxFind,
                this.toolStripLabelFind});
            resources.ApplyResources(this.toolStripTop, "toolStripTop");
            this.toolStripTop.Name = "toolStripTop";
            // 
            // toolStripBottom
            // 
            resources.ApplyResources(this.toolStripBottom, "toolStripBottom");
            this.toolStripBottom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripBottom.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabelRow,
            this.toolStripTextBoxRow,
            this.toolStripLabelTotalRows,
            this.toolStripSeparator4,
            this.toolStripLabelNbSelected,
            this.toolStripLabelSearchSelect,
            this.toolStripSeparator5,
            this.toolStripSplitButtonOptions});
            this.toolStripBottom.Name = "toolStripBottom";
            // 
            // contextMenuDataGridCell
            // 
            this.contextMenuDataGridCell.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.cutCellContexMenuItem,
            this.copyCellContexMenuItem,
            this.pasteCellContexMenuItem,
            this.editCellContexMenuItem,
            this.zoomtoCellContexMenuItem,
            this.helpCellContexMenuItem});
            this.contextMenuDataGridCell.Name = "contextMenuDataGridCell";
            resources.ApplyResources(this.contextMenuDataGridCell, "contextMenuDataGridCell");
            this.contextMenuDataGridCell.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // cutCellContexMenuItem
            // 
            this.cutCellContexMenuItem.Name = "cutCellContexMenuItem";
            resources.ApplyResources(this.cutCellContexMenuItem, "cutCellContexMenuItem");
            this.cutCellContexMenuItem.Click += new System.EventHandler(this.cutCellContexMenuItem_Click);
            this.cutCellContexMenuItem.Image = GetResIcon("MenuCut").ToBitmap();
            // 
            // copyCellContexMenuItem
            // 
            this.copyCellContexMenuItem.Name = "copyCellContexMenuItem";
            resources.ApplyResources(this.copyCellContexMenuItem, "copyCellContexMenuItem");
            this.copyCellContexMenuItem.Click += new System.EventHandler(this.copyCellContexMenuItem_Click);
            this.copyCellContexMenuItem.Image = GetResIcon("MenuCopy").ToBitmap();
            // 
            // pasteCellContexMenuItem
            // 
            this.pasteCellContexMenuItem.Name = "pasteCellContexMenuItem";
            resources.ApplyResources(this.pasteCellContexMenuItem, "pasteCellContexMenuItem");
            this.pasteCellContexMenuItem.Click += new System.EventHandler(this.pasteCellContexMenuItem_Click);
            this.pasteCellContexMenuItem.Image = GetResIcon("MenuPaste").ToBitmap();
            // 
            // editCellContexMenuItem
            // 
            this.editCellContexMenuItem.Name = "editCellContexMenuItem";
            resources.ApplyResources(this.editCellContexMenuItem, "editCellContexMenuItem");
            this.editCellContexMenuItem.Click += new System.EventHandler(this.editCellContexMenuItem_Click);
            this.editCellContexMenuItem.Image = GetResIcon("MenuEdit").ToBitmap();
            // 
            // zoomtoCellContexMenuItem
            // 
            this.zoomtoCellContexMenuItem.Name = "zoomtoCellContexMenuItem";
            resources.ApplyResources(this.zoomtoCellContexMenuItem, "zoomtoCellContexMenuItem");
            this.zoomtoCellContexMenuItem.Click += new System.EventHandler(this.zoomtoCellContexMenuItem_Click);
            this.zoomtoCellContexMenuItem.Image = GetResIcon("Zoom").ToBitmap();
            // 
            // helpCellContexMenuItem
            // 
            this.helpCellContexMenuItem.Name = "helpCellContexMenuItem";
            resources.ApplyResources(this.helpCellContexMenuItem, "helpCellContexMenuItem");
            this.helpCellContexMenuItem.Click += new System.EventHandler(this.helpCellContexMenuItem_Click);
            this.helpCellContexMenuItem.Image = GetResIcon("Help").ToBitmap();
            // 
            // contextMenuCalculationOption
            // 
            this.contextMenuCalculationOption.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.contextCalculationAdd,
            this.contextCalculationEdit,
            this.contextCalculationDelete});
            this.contextMenuCalculationOption.Name = "contextMenuCalculationOption";
            resources.ApplyResources(this.contextMenuCalculationOption, "contextMenuCalculationOption");
            // 
            // contextCalculationEdit
            // 
            this.contextCalculationEdit.Name = "contextCalculationEdit";
            resources.ApplyResources(this.contextCalculationEdit, "contextCalculationEdit");
            this.contextCalculationEdit.Click += new System.EventHandler(this.contextCalculationEdit_Click);
            // 
            // contextCalculationDelete
            // 
            this.contextCalculationDelete.Name = "contextCalculationDelete";
            resources.ApplyResources(this.contextCalculationDelete, "contextCalculationDelete");
            this.contextCalculationDelete.Click += new System.EventHandler(this.contextCalculationDelete_Click);
            // 
            // contextCalculationAdd
            // 
            this.contextCalculationAdd.Name = "contextCalculationAdd";
            resources.ApplyResources(this.contextCalculationAdd, "contextCalculationAdd");
            this.contextCalculationAdd.Click += new System.EventHandler(this.contextCalculationAdd_Click);
            // 
            // contextMenuDataGridRow
            // 
            this.contextMenuDataGridRow.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.exportRowContextMenuItem,
            this.selectRowContextMenuItem,
            this.selectAllRowContextMenuItem,
            this.selectNoneRowContextMenuItem,
            this.zoomToRowContextMenuItem,
            this.toolStripSeparator6,
            this.createPointRowMenuItem,
            this.createCoGoPointRowMenuItem,
            this.toolStripSeparator7,
            this.removePointRowMenuItem,
            this.deletePointRowMenuItem,
            this.toolStripSeparator8,
            this.copyPointRowMenuItem,
            this.pastePointRowMenuItem,
            this.toolStripSeparator9,
            this.helpRowContextMenuItem});
            this.contextMenuDataGridRow.Name = "contextMenuDataGridRow";
            resources.ApplyResources(this.contextMenuDataGridRow, "contextMenuDataGridRow");
            this.contextMenuDataGridRow.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.contextMenuDataGridRow.MouseLeave += new System.EventHandler(this.contextMenuDataGridRow_MouseLeave);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            resources.ApplyResources(this.toolStripSeparator6, "toolStripSeparator6");
            //
            // toolStripSeparator7
            //
            this.toolStripSeparator7.Name = "toolStripSeparator7";
            resources.ApplyResources(this.toolStripSeparator7, "toolStripSeparator7");
            //
            // toolStripSeparator8
            //
            this.toolStripSeparator8.Name = "toolStripSeparator8";
            resources.ApplyResources(this.toolStripSeparator8, "toolStripSeparator8");
            //
            // toolStripSeparator9
            //
            this.toolStripSeparator9.Name = "toolStripSeparator9";
            resources.ApplyResources(this.toolStripSeparator9, "toolStripSeparator9");
            // 
            // createPointRowMenuItem
            // 
            this.createPointRowMenuItem.Name = "createPointRowMenuItem";
            resources.ApplyResources(this.createPointRowMenuItem, "createPointRowMenuItem");
            this.createPointRowMenuItem.Click += new System.EventHandler(this.createPointRowMenuItem_Click);
            this.createPointRowMenuItem.Image = GetResIcon("CreatePoint").ToBitmap();
            this.createPointRowMenuItem.AutoToolTip = false;
            this.createPointRowMenuItem.MouseEnter += new System.EventHandler(contextMenuDataGridMenuItem_MouseEnter);
            this.createPointRowMenuItem.MouseLeave += new System.EventHandler(contextMenuDataGridMenuItem_MouseLeave);
            // 
            // createCoGoPointRowMenuItem
            // 
            this.createCoGoPointRowMenuItem.Name = "createCoGoPointRowMenuItem";
            resources.ApplyResources(this.createCoGoPointRowMenuItem, "createCoGoPointRowMenuItem");
            this.createCoGoPointRowMenuItem.Click += new System.EventHandler(this.createCoGoPointRowMenuItem_Click);
            this.createCoGoPointRowMenuItem.Image = GetResIcon("CreateCogoPoint").ToBitmap();
            this.createCoGoPointRowMenuItem.AutoToolTip = false;
            this.createCoGoPointRowMenuItem.MouseEnter += new System.EventHandler(contextMenuDataGridMenuItem_MouseEnter);
            this.createCoGoPointRowMenuItem.MouseLeave += new System.EventHandler(contextMenuDataGridMenuItem_MouseLeave);
            // 
            // copyPointRowMenuItem
            // 
            this.copyPointRowMenuItem.Name = "copyPointRowMenuItem";
            resources.ApplyResources(this.copyPointRowMenuItem, "copyPointRowMenuItem");
            this.copyPointRowMenuItem.Click += new System.EventHandler(this.copyPointRowMenuItem_Click);
            this.copyPointRowMenuItem.Image = GetResIcon("Copy").ToBitmap();
            this.copyPointRowMenuItem.AutoToolTip = false;
            this.copyPointRowMenuItem.MouseEnter += new System.EventHandler(contextMenuDataGridMenuItem_MouseEnter);
            this.copyPointRowMenuItem.MouseLeave += new System.EventHandler(contextMenuDataGridMenuItem_MouseLeave);
            // 
            // pastePointRowMenuItem
            // 
            this.pastePointRowMenuItem.Name = "pastePointRowMenuItem";
            resources.ApplyResources(this.pastePointRowMenuItem, "pastePointRowMenuItem");
            this.pastePointRowMenuItem.Click += new System.EventHandler(this.pastePointRowMenuItem_Click);
            this.pastePointRowMenuItem.Image = GetResIcon("Paste").ToBitmap();
            this.pastePointRowMenuItem.AutoToolTip = false;
            this.pastePointRowMenuItem.MouseEnter += new System.EventHandler(contextMenuDataGridMenuItem_MouseEnter);
            this.pastePointRowMenuItem.MouseLeave += new System.EventHandler(contextMenuDataGridMenuItem_MouseLeave);
            // 
            // removePointRowMenuItem
            // 
            this.removePointRowMenuItem.Name = "removePointRowMenuItem";
            resources.ApplyResources(this.removePointRowMenuItem, "removePointRowMenuItem");
            this.removePointRowMenuItem.Click += new System.EventHandler(this.removePointRowMenuItem_Click);
            this.removePointRowMenuItem.Image = GetResIcon("Remove").ToBitmap();
            this.removePointRowMenuItem.AutoToolTip = false;
            this.removePointRowMenuItem.MouseEnter += new System.EventHandler(contextMenuDataGridMenuItem_MouseEnter);
            this.removePointRowMenuItem.MouseLeave += new System.EventHandler(contextMenuDataGridMenuItem_MouseLeave);
            // 
            // deletePointRowMenuItem
            // 
            this.deletePointRowMenuItem.Name = "deletePointRowMenuItem";
            resources.ApplyResources(this.deletePointRowMenuItem, "deletePointRowMenuItem");
            this.deletePointRowMenuItem.Click += new System.EventHandler(this.deletePointRowMenuItem_Click);
            this.deletePointRowMenuItem.Image = GetResIcon("DeletePoint").ToBitmap();
            this.deletePointRowMenuItem.AutoToolTip = false;
            this.deletePointRowMenuItem.MouseEnter += new System.EventHandler(contextMenuDataGridMenuItem_MouseEnter);
            this.deletePointRowMenuItem.MouseLeave += new System.EventHandler(contextMenuDataGridMenuItem_MouseLeave);
            // 
            // exportRowContextMenuItem
            // 
            this.exportRowContextMenuItem.Name = "exportRowContextMenuItem";
            resources.ApplyResources(this.exportRowContextMenuItem, "exportRowContextMenuItem");
            this.exportRowContextMenuItem.Click += new System.EventHandler(this.exportRowContextMenuItem_Click);
            this.exportRowContextMenuItem.Image = GetResIcon("MenuExport").ToBitmap();
            // 
            // selectRowContextMenuItem
            // 
            this.selectRowContextMenuItem.Name = "selectRowContextMenuItem";
            resources.ApplyResources(this.selectRowContextMenuItem, "selectRowContextMenuItem");
            this.selectRowContextMenuItem.Click += new System.EventHandler(this.selectRowContextMenuItem_Click);
            this.selectRowContextMenuItem.Image = GetResIcon("MenuSelect").ToBitmap();
            // 
            // selectAllRowContextMenuItem
            // 
            this.selectAllRowContextMenuItem.Name = "selectAllRowContextMenuItem";
            resources.ApplyResources(this.selectAllRowContextMenuItem, "selectAllRowContextMenuItem");
            this.selectAllRowContextMenuItem.Click += new System.EventHandler(this.selectAllRowContextMenuItem_Click);
            // 
            // selectNoneRowContextMenuItem
            // 
            this.selectNoneRowContextMenuItem.Name = "selectNoneRowContextMenuItem";
            resources.ApplyResources(this.selectNoneRowContextMenuItem, "selectNoneRowContextMenuItem");
            this.selectNoneRowContextMenuItem.Click += new System.EventHandler(this.selectNoneRowContextMenuItem_Click);
            // 
            // zoomToRowContextMenuItem
            // 
            this.zoomToRowContextMenuItem.Name = "zoomToRowContextMenuItem";
            resources.ApplyResources(this.zoomToRowContextMenuItem, "zoomToRowContextMenuItem");
            this.zoomToRowContextMenuItem.Click += new System.EventHandler(this.zoomToRowContextMenuItem_Click);
            this.zoomToRowContextMenuItem.Image = GetResIcon("Zoom").ToBitmap();
            // 
            // helpRowContextMenuItem
            // 
            this.helpRowContextMenuItem.Name = "helpRowContextMenuItem";
            resources.ApplyResources(this.helpRowContextMenuItem, "helpRowContextMenuItem");
            this.helpRowContextMenuItem.Click += new System.EventHandler(this.helpRowContextMenuItem_Click);
            this.helpRowContextMenuItem.Image = GetResIcon("Help").ToBitmap();
            this.helpRowContextMenuItem.AutoToolTip = false;
            this.helpRowContextMenuItem.MouseEnter += new System.EventHandler(contextMenuDataGridMenuItem_MouseEnter);
            this.helpRowContextMenuItem.MouseLeave += new System.EventHandler(contextMenuDataGridMenuItem_MouseLeave);
            // 
            // imageListFilter
            // 
            this.imageListFilter.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListFilter.ImageStream")));
            this.imageListFilter.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListFilter.Images.SetKeyName(0, "find_in_columns");
            this.imageListFilter.Images.SetKeyName(1, "add_find_filter");
            this.imageListFilter.Images.SetKeyName(2, "remove_find_filter");
            // 
            // GridForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.toolStripBottom);
            this.Controls.Add(this.toolStripTop);
            this.Controls.Add(this.dataGridView);
            this.Name = "GridForm";
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView)).EndInit();
            this.toolStripTop.ResumeLayout(false);
            this.toolStripTop.PerformLayout();
            this.toolStripBottom.ResumeLayout(false);
            this.toolStripBottom.PerformLayout();
            this.contextMenuDataGridCell.ResumeLayout(false);
            this.contextMenuDataGridRow.ResumeLayout(false);
            this.contextMenuCalculationOption.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DataGridViewEx dataGridView;
        private Autodesk.Internal.Windows.ToolTip m_pToolTip;
        private ToolStripEx toolStripTop;
        private ToolStripEx toolStripBottom;
        private System.Windows.Forms.ToolStripLabel toolStripLabelData;
        private DataViewComboBoxTreeStrip toolStripComboBoxData;
        private System.Windows.Forms.ToolStripComboBox toolStripComboBox;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton toolStripButtonZoomTo;
        private System.Windows.Forms.ToolStripButton toolStripButtonScrollTo;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton toolStripButtonHelp;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripSplitButton toolStripSplitButtonOptions;
        private System.Windows.Forms.ToolStripMenuItem helpToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem resetColumnsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem zoomToToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem promoteToLayerToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem selectNoneToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem selectAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem pasteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem copyToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem cutToolStripMenuItem;

        private System.Windows.Forms.ToolStripMenuItem exportToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator firstToolStripSeparator;
        private System.Windows.Forms.ToolStripMenuItem createExtendedPropertiesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem createCalculationToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem manageExtendedPropertiesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem manageCalculationToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem showInMapExplorerToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem splitMergeRulesToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator secondToolStripSeparator;
        private System.Windows.Forms.ToolStripSeparator thirdToolStripSeparator;
        private System.Windows.Forms.ToolStripComboBox toolStripComboBoxFind;
        private System.Windows.Forms.ToolStripLabel toolStripLabelFind;
        private System.Windows.Forms.ToolStripLabel toolStripLabelRow;
        private System.Windows.Forms.ToolStripTextBox toolStripTextBoxRow;
        private System.Windows.Forms.ToolStripLabel toolStripLabelTotalRows;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripLabel toolStripLabelNbSelected;
        private System.Windows.Forms.ContextMenuStrip contextMenuDataGridCell;
        private System.Windows.Forms.ToolStripMenuItem cutCellContexMenuItem;
        private System.Windows.Forms.ToolStripMenuItem copyCellContexMenuItem;
        private System.Windows.Forms.ToolStripMenuItem pasteCellContexMenuItem;
        private System.Windows.Forms.ToolStripMenuItem editCellContexMenuItem;
        private System.Windows.Forms.ToolStripMenuItem helpCellContexMenuItem;
        private System.Windows.Forms.ToolStripMenuItem zoomtoCellContexMenuItem;
        private System.Windows.Forms.ContextMenuStrip contextMenuDataGridRow;
        private System.Windows.Forms.ToolStripMenuItem selectRowContextMenuItem;
        private System.Windows.Forms.ToolStripMenuItem selectAllRowContextMenuItem;
        private System.Windows.Forms.ToolStripMenuItem exportRowContextMenuItem;
        private System.Windows.Forms.ToolStripMenuItem selectNoneRowContextMenuItem;
        private System.Windows.Forms.ToolStripMenuItem zoomToRowContextMenuItem;
        private System.Windows.Forms.ToolStripMenuItem helpRowContextMenuItem;
        private System.Windows.Forms.ToolStripButton toolStripButtonFind;
        private System.Windows.Forms.ToolStripLabel toolStripLabelSearchSelect;
        private System.Windows.Forms.ImageList imageListFilter;
        private System.Windows.Forms.ContextMenuStrip contextMenuCalculationOption;
        private System.Windows.Forms.ToolStripMenuItem contextCalculationEdit;
        private System.Windows.Forms.ToolStripMenuItem contextCalculationDelete;
        private System.Windows.Forms.ToolStripMenuItem contextCalculationAdd;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.ToolStripMenuItem createPointRowMenuItem;
        private System.Windows.Forms.ToolStripMenuItem createCoGoPointRowMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator7;
        private System.Windows.Forms.ToolStripMenuItem copyPointRowMenuItem;
        private System.Windows.Forms.ToolStripMenuItem pastePointRowMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator8;
        private System.Windows.Forms.ToolStripMenuItem removePointRowMenuItem;
        private System.Windows.Forms.ToolStripMenuItem deletePointRowMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator9;

        private System.Collections.Hashtable rightClickTooltips;
        private System.Collections.Hashtable statusBarStatusState;
        private Autodesk.AutoCAD.Windows.Pane rightClickToolTipPane;
    }
}
