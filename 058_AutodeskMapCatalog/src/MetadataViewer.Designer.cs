namespace Autodesk.Map.Catalog
{
    partial class MetadataViewer
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.ToolStrip _toolStripMain;
        private System.Windows.Forms.SplitContainer _scMainContainer;
        private System.Windows.Forms.ImageList _imageProvider;
        private System.Windows.Forms.ContextMenuStrip _cmsCreateFromTemplate;
        private System.Windows.Forms.ToolStripButton _tsbImportResource;
        private System.Windows.Forms.ToolStripButton _tsbExportResource;
        private System.Windows.Forms.SplitContainer _scLeftSide;
        private System.Windows.Forms.SplitContainer _scCurrentDrawing;
        private System.Windows.Forms.Label _labCurrentDrawing;
        private System.Windows.Forms.SplitContainer _scFolderShotcut;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.CheckBox _cbShowAllFeatureClasses;
        private System.Windows.Forms.TreeView _tvCurrentProject;
        private System.Windows.Forms.Label _labFolderShortcut;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton _tsbAddFolderShotcut;
        private System.Windows.Forms.ToolStripButton _tsbRemoveFolderShotcut;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TreeView _tvFolderShotcut;
        private System.Windows.Forms.ToolStripButton _tsbUpdateAutoField;
        private System.Windows.Forms.ToolStripButton _tsbUpdateAll;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton _tsbEditMetadata;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator13;
        private System.Windows.Forms.ToolStripButton _tsbMakeTemplate;
        private System.Windows.Forms.ToolStripButton _tsbMetadataOptions;
        private System.Windows.Forms.ToolStripButton _tsbHelp;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ContextMenuStrip _cmsResourceTreeView;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem _tsmiImportResource;
        private System.Windows.Forms.ToolStripMenuItem _tsmiExportResource;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator8;
        private System.Windows.Forms.ToolStripMenuItem _tsmiRefreshResource;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ToolTip toolTip1;
        private Autodesk.Map.Metadata.Common.UI.TabStripPage _tpMetadataPage;
        private Autodesk.Map.Metadata.Common.UI.TabStripPage _tpSummaryPage;
        private System.Windows.Forms.WebBrowser _metadataBrowser;
        private System.Windows.Forms.ToolStrip _tsMetadataPage;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.ToolStripComboBox _tscbbStylesheet;
        private System.Windows.Forms.ToolStripLabel _tsllLearnMore;
        private System.Windows.Forms.ToolStripLabel toolStripLabel3;
        private System.Windows.Forms.TableLayoutPanel _tlpSummary;
        private System.Windows.Forms.Panel _panelSummary;
        private System.Windows.Forms.TextBox textBoxFileName;
        private System.Windows.Forms.PictureBox pictureBoxFile;
        private System.Windows.Forms.Label labelFileTypeValue;
        private System.Windows.Forms.Label labelFileType;
        private System.Windows.Forms.Label labelLocationValue;
        private System.Windows.Forms.Label labelLocation;
        private System.Windows.Forms.Label labelDescriptionValue;
        private System.Windows.Forms.Label labelDescription;
        private System.Windows.Forms.Label labelSizeValue;
        private System.Windows.Forms.Label labelSize;
        private System.Windows.Forms.Label labelCreated;
        private System.Windows.Forms.CheckBox checkBoxHidden;
        private System.Windows.Forms.CheckBox checkBoxReadOnly;
        private System.Windows.Forms.Label labelAttribute;
        private System.Windows.Forms.Label labelAccessValue;
        private System.Windows.Forms.Label labelAccessed;
        private System.Windows.Forms.Label labelModifiedValue;
        private System.Windows.Forms.Label labelModified;
        private System.Windows.Forms.Label labelCreatedValue;
        private System.Windows.Forms.CheckBox checkBoxArchive;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.TableLayoutPanel _tlpMain;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.TableLayoutPanel _tlpMetadata;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel4;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel5;
        private System.Windows.Forms.ToolStripButton _tsbPrintMetadata;
        private Autodesk.Map.Metadata.Common.UI.TabStrip _tcRightSide;
        private System.Windows.Forms.ToolStripMenuItem _ctsmiMakeTemplate;
        private System.Windows.Forms.ToolStripMenuItem _ctsmiUpdateAutoField;
        private System.Windows.Forms.ToolStripMenuItem _ctsmiUpdateAll;
        private System.Windows.Forms.ToolStripMenuItem _ctsmiEditMetadata;
        private System.Windows.Forms.ToolStripMenuItem _ctsmiCreateFromTemplate;
        private System.Windows.Forms.ToolStripMenuItem _ctsmiCopyMetadata;
        private System.Windows.Forms.ToolStripMenuItem _ctsmiPasteMetadata;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripMenuItem _tsmiPublishMetadata;
        private System.Windows.Forms.ToolStripLabel _tslBlank;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.ToolStripButton _tsbPublishMetadata;
        private System.Windows.Forms.TableLayoutPanel _tlpSummaryInner;
        private System.Windows.Forms.ToolStripButton _tsbMoreMetadata;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MetadataViewer));
            this._scCurrentDrawing = new System.Windows.Forms.SplitContainer();
            this._labCurrentDrawing = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this._tvCurrentProject = new System.Windows.Forms.TreeView();
            this._cmsResourceTreeView = new System.Windows.Forms.ContextMenuStrip(this.components);
            this._ctsmiUpdateAutoField = new System.Windows.Forms.ToolStripMenuItem();
            this._ctsmiUpdateAll = new System.Windows.Forms.ToolStripMenuItem();
            this._ctsmiEditMetadata = new System.Windows.Forms.ToolStripMenuItem();
            this._ctsmiCreateFromTemplate = new System.Windows.Forms.ToolStripMenuItem();
            this._cmsCreateFromTemplate = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this._ctsmiCopyMetadata = new System.Windows.Forms.ToolStripMenuItem();
            this._ctsmiPasteMetadata = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this._ctsmiMakeTemplate = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            this._tsmiRefreshResource = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this._tsmiExportResource = new System.Windows.Forms.ToolStripMenuItem();
            this._tsmiImportResource = new System.Windows.Forms.ToolStripMenuItem();
            this._tsmiPublishMetadata = new System.Windows.Forms.ToolStripMenuItem();
            this._imageProvider = new System.Windows.Forms.ImageList(this.components);
            this.label2 = new System.Windows.Forms.Label();
            this._cbShowAllFeatureClasses = new System.Windows.Forms.CheckBox();
            this._scFolderShotcut = new System.Windows.Forms.SplitContainer();
            this._labFolderShortcut = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this._tvFolderShotcut = new System.Windows.Forms.TreeView();
            this.label4 = new System.Windows.Forms.Label();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this._tsbAddFolderShotcut = new System.Windows.Forms.ToolStripButton();
            this._tsbRemoveFolderShotcut = new System.Windows.Forms.ToolStripButton();
            this._toolStripMain = new System.Windows.Forms.ToolStrip();
            this._tsbImportResource = new System.Windows.Forms.ToolStripButton();
            this._tsbExportResource = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this._tsbPrintMetadata = new System.Windows.Forms.ToolStripButton();
            this._tsbPublishMetadata = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this._tsbUpdateAutoField = new System.Windows.Forms.ToolStripButton();
            this._tsbUpdateAll = new System.Windows.Forms.ToolStripButton();
            this._tsbEditMetadata = new System.Windows.Forms.ToolStripButton();
            this._tsbMakeTemplate = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator13 = new System.Windows.Forms.ToolStripSeparator();
            this._tsbMetadataOptions = new System.Windows.Forms.ToolStripButton();
            this._tsbHelp = new System.Windows.Forms.ToolStripButton();
            this.toolStripLabel3 = new System.Windows.Forms.ToolStripLabel();
            this._tsllLearnMore = new System.Windows.Forms.ToolStripLabel();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this._tslBlank = new System.Windows.Forms.ToolStripLabel();
            this._scMainContainer = new System.Windows.Forms.SplitContainer();
            this._scLeftSide = new System.Windows.Forms.SplitContainer();
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel5 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this._tcRightSide = new Autodesk.Map.Metadata.Common.UI.TabStrip();
            this._tpMetadataPage = new Autodesk.Map.Metadata.Common.UI.TabStripPage();
            this._tpSummaryPage = new Autodesk.Map.Metadata.Common.UI.TabStripPage();
            this._tlpMetadata = new System.Windows.Forms.TableLayoutPanel();
            this._tsMetadataPage = new System.Windows.Forms.ToolStrip();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this._tscbbStylesheet = new System.Windows.Forms.ToolStripComboBox();
            this._tsbMoreMetadata = new System.Windows.Forms.ToolStripButton();
            this._metadataBrowser = new System.Windows.Forms.WebBrowser();
            this._tlpSummary = new System.Windows.Forms.TableLayoutPanel();
            this._panelSummary = new System.Windows.Forms.Panel();
            this._tlpSummaryInner = new System.Windows.Forms.TableLayoutPanel();
            this.pictureBoxFile = new System.Windows.Forms.PictureBox();
            this.textBoxFileName = new System.Windows.Forms.TextBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.labelFileType = new System.Windows.Forms.Label();
            this.labelFileTypeValue = new System.Windows.Forms.Label();
            this.checkBoxArchive = new System.Windows.Forms.CheckBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.checkBoxHidden = new System.Windows.Forms.CheckBox();
            this.labelDescription = new System.Windows.Forms.Label();
            this.checkBoxReadOnly = new System.Windows.Forms.CheckBox();
            this.labelDescriptionValue = new System.Windows.Forms.Label();
            this.labelAttribute = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.labelLocation = new System.Windows.Forms.Label();
            this.labelLocationValue = new System.Windows.Forms.Label();
            this.labelAccessValue = new System.Windows.Forms.Label();
            this.labelSize = new System.Windows.Forms.Label();
            this.labelAccessed = new System.Windows.Forms.Label();
            this.labelSizeValue = new System.Windows.Forms.Label();
            this.labelModifiedValue = new System.Windows.Forms.Label();
            this.labelCreated = new System.Windows.Forms.Label();
            this.labelModified = new System.Windows.Forms.Label();
            this.labelCreatedValue = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this._tlpMain = new System.Windows.Forms.TableLayoutPanel();
            this._scCurrentDrawing.Panel1.SuspendLayout();
            this._scCurrentDrawing.Panel2.SuspendLayout();
            this._scCurrentDrawing.SuspendLayout();
            this.panel3.SuspendLayout();
            this._cmsResourceTreeView.SuspendLayout();
            this._scFolderShotcut.Panel1.SuspendLayout();
            this._scFolderShotcut.Panel2.SuspendLayout();
            this._scFolderShotcut.SuspendLayout();
            this.panel2.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this._toolStripMain.SuspendLayout();
            this._scMainContainer.Panel1.SuspendLayout();
            this._scMainContainer.Panel2.SuspendLayout();
            this._scMainContainer.SuspendLayout();
            this._scLeftSide.Panel1.SuspendLayout();
            this._scLeftSide.Panel2.SuspendLayout();
            this._scLeftSide.SuspendLayout();
            this.tableLayoutPanel4.SuspendLayout();
            this.tableLayoutPanel5.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this._tcRightSide.SuspendLayout();
            this._tlpMetadata.SuspendLayout();
            this._tsMetadataPage.SuspendLayout();
            this._tlpSummary.SuspendLayout();
            this._panelSummary.SuspendLayout();
            this._tlpSummaryInner.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxFile)).BeginInit();
            this._tlpMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // _scCurrentDrawing
            // 
            resources.ApplyResources(this._scCurrentDrawing, "_scCurrentDrawing");
            this._scCurrentDrawing.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this._scCurrentDrawing.Name = "_scCurrentDrawing";
            // 
            // _scCurrentDrawing.Panel1
            // 
            this._scCurrentDrawing.Panel1.Controls.Add(this._labCurrentDrawing);
            // 
            // _scCurrentDrawing.Panel2
            // 
            this._scCurrentDrawing.Panel2.Controls.Add(this.panel3);
            this._scCurrentDrawing.Panel2.Controls.Add(this.label2);
            this._scCurrentDrawing.Panel2.Controls.Add(this._cbShowAllFeatureClasses);
            // 
            // _labCurrentDrawing
            // 
            this._labCurrentDrawing.BackColor = System.Drawing.SystemColors.ActiveCaption;
            resources.ApplyResources(this._labCurrentDrawing, "_labCurrentDrawing");
            this._labCurrentDrawing.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this._labCurrentDrawing.Name = "_labCurrentDrawing";
            this.toolTip1.SetToolTip(this._labCurrentDrawing, resources.GetString("_labCurrentDrawing.ToolTip"));
            this._labCurrentDrawing.Click += new System.EventHandler(this._labCurrentDrawing_Click);
            this._labCurrentDrawing.Paint += new System.Windows.Forms.PaintEventHandler(this._labCurrentDrawing_Paint);
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.SystemColors.Window;
            this.panel3.Controls.Add(this._tvCurrentProject);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // _tvCurrentProject
            // 
            this._tvCurrentProject.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this._tvCurrentProject.ContextMenuStrip = this._cmsResourceTreeView;
            resources.ApplyResources(this._tvCurrentProject, "_tvCurrentProject");
            this._tvCurrentProject.HideSelection = false;
            this._tvCurrentProject.ImageList = this._imageProvider;
            this._tvCurrentProject.Name = "_tvCurrentProject";
            this._tvCurrentProject.ShowNodeToolTips = true;
            this.toolTip1.SetToolTip(this._tvCurrentProject, resources.GetString("_tvCurrentProject.ToolTip"));
            this._tvCurrentProject.MouseClick += new System.Windows.Forms.MouseEventHandler(this._resourceTreeView_MouseClick);
            this._tvCurrentProject.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this._resourceTreeView_BeforeExpand);
            this._tvCurrentProject.Enter += new System.EventHandler(this._resourceTreeView_Enter);
            this._tvCurrentProject.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this._resourceTreeView_AfterSelect);
            // 
            // _cmsResourceTreeView
            // 
            this._cmsResourceTreeView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._ctsmiUpdateAutoField,
            this._ctsmiUpdateAll,
            this._ctsmiEditMetadata,
            this._ctsmiCreateFromTemplate,
            this.toolStripSeparator4,
            this._ctsmiCopyMetadata,
            this._ctsmiPasteMetadata,
            this.toolStripSeparator5,
            this._ctsmiMakeTemplate,
            this.toolStripSeparator8,
            this._tsmiRefreshResource,
            this.toolStripSeparator3,
            this._tsmiExportResource,
            this._tsmiImportResource,
            this._tsmiPublishMetadata});
            this._cmsResourceTreeView.Name = "_cmsCurrentProject";
            resources.ApplyResources(this._cmsResourceTreeView, "_cmsResourceTreeView");
            this._cmsResourceTreeView.Opening += new System.ComponentModel.CancelEventHandler(this._cmsResourceTreeView_Opening);
            // 
            // _ctsmiUpdateAutoField
            // 
            resources.ApplyResources(this._ctsmiUpdateAutoField, "_ctsmiUpdateAutoField");
            this._ctsmiUpdateAutoField.Name = "_ctsmiUpdateAutoField";
            // 
            // _ctsmiUpdateAll
            // 
            resources.ApplyResources(this._ctsmiUpdateAll, "_ctsmiUpdateAll");
            this._ctsmiUpdateAll.Name = "_ctsmiUpdateAll";
            // 
            // _ctsmiEditMetadata
            // 
            resources.ApplyResources(this._ctsmiEditMetadata, "_ctsmiEditMetadata");
            this._ctsmiEditMetadata.Name = "_ctsmiEditMetadata";
            // 
            // _ctsmiCreateFromTemplate
            // 
            this._ctsmiCreateFromTemplate.DropDown = this._cmsCreateFromTemplate;
            resources.ApplyResources(this._ctsmiCreateFromTemplate, "_ctsmiCreateFromTemplate");
            this._ctsmiCreateFromTemplate.Name = "_ctsmiCreateFromTemplate";
            // 
            // _cmsCreateFromTemplate
            // 
            this._cmsCreateFromTemplate.Name = "_cmsCreateFromTemplate";
            this._cmsCreateFromTemplate.OwnerItem = this._ctsmiCreateFromTemplate;
            resources.ApplyResources(this._cmsCreateFromTemplate, "_cmsCreateFromTemplate");
            this._cmsCreateFromTemplate.Opening += new System.ComponentModel.CancelEventHandler(this._cmsCreateFromTemplate_Opening);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
            // 
            // _ctsmiCopyMetadata
            // 
            resources.ApplyResources(this._ctsmiCopyMetadata, "_ctsmiCopyMetadata");
            this._ctsmiCopyMetadata.Name = "_ctsmiCopyMetadata";
            // 
            // _ctsmiPasteMetadata
            // 
            resources.ApplyResources(this._ctsmiPasteMetadata, "_ctsmiPasteMetadata");
            this._ctsmiPasteMetadata.Name = "_ctsmiPasteMetadata";
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            resources.ApplyResources(this.toolStripSeparator5, "toolStripSeparator5");
            // 
            // _ctsmiMakeTemplate
            // 
            resources.ApplyResources(this._ctsmiMakeTemplate, "_ctsmiMakeTemplate");
            this._ctsmiMakeTemplate.Name = "_ctsmiMakeTemplate";
            // 
            // toolStripSeparator8
            // 
            this.toolStripSeparator8.Name = "toolStripSeparator8";
            resources.ApplyResources(this.toolStripSeparator8, "toolStripSeparator8");
            // 
            // _tsmiRefreshResource
            // 
            resources.ApplyResources(this._tsmiRefreshResource, "_tsmiRefreshResource");
            this._tsmiRefreshResource.Name = "_tsmiRefreshResource";
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // _tsmiExportResource
            // 
            resources.ApplyResources(this._tsmiExportResource, "_tsmiExportResource");
            this._tsmiExportResource.Name = "_tsmiExportResource";
            // 
            // _tsmiImportResource
            // 
            resources.ApplyResources(this._tsmiImportResource, "_tsmiImportResource");
            this._tsmiImportResource.Name = "_tsmiImportResource";
            // 
            // _tsmiPublishMetadata
            // 
            resources.ApplyResources(this._tsmiPublishMetadata, "_tsmiPublishMetadata");
            this._tsmiPublishMetadata.Name = "_tsmiPublishMetadata";
            // 
            // _imageProvider
            // 
            this._imageProvider.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("_imageProvider.ImageStream")));
            this._imageProvider.TransparentColor = System.Drawing.Color.Transparent;
            this._imageProvider.Images.SetKeyName(0, "map.jpg");
            this._imageProvider.Images.SetKeyName(1, "node_localconnection.jpg");
            this._imageProvider.Images.SetKeyName(2, "node_folder.jpg");
            this._imageProvider.Images.SetKeyName(3, "node_connection.jpg");
            this._imageProvider.Images.SetKeyName(4, "node_schema.jpg");
            this._imageProvider.Images.SetKeyName(5, "node_featureclass.jpg");
            this._imageProvider.Images.SetKeyName(6, "node_unclassified.jpg");
            this._imageProvider.Images.SetKeyName(7, "node_unknow.jpg");
            this._imageProvider.Images.SetKeyName(8, "node_layer.jpg");
            this._imageProvider.Images.SetKeyName(9, "node_map.jpg");
            this._imageProvider.Images.SetKeyName(10, "Data_Table.ico");
            // 
            // label2
            // 
            this.label2.BackColor = System.Drawing.SystemColors.ButtonShadow;
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // _cbShowAllFeatureClasses
            // 
            resources.ApplyResources(this._cbShowAllFeatureClasses, "_cbShowAllFeatureClasses");
            this._cbShowAllFeatureClasses.Checked = true;
            this._cbShowAllFeatureClasses.CheckState = System.Windows.Forms.CheckState.Checked;
            this._cbShowAllFeatureClasses.Name = "_cbShowAllFeatureClasses";
            this._cbShowAllFeatureClasses.UseVisualStyleBackColor = true;
            this._cbShowAllFeatureClasses.CheckedChanged += new System.EventHandler(this._cbShowAllFeatureClasses_CheckedChanged);
            // 
            // _scFolderShotcut
            // 
            resources.ApplyResources(this._scFolderShotcut, "_scFolderShotcut");
            this._scFolderShotcut.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this._scFolderShotcut.Name = "_scFolderShotcut";
            // 
            // _scFolderShotcut.Panel1
            // 
            this._scFolderShotcut.Panel1.BackColor = System.Drawing.SystemColors.Control;
            this._scFolderShotcut.Panel1.Controls.Add(this._labFolderShortcut);
            // 
            // _scFolderShotcut.Panel2
            // 
            this._scFolderShotcut.Panel2.BackColor = System.Drawing.SystemColors.Control;
            this._scFolderShotcut.Panel2.Controls.Add(this.panel2);
            this._scFolderShotcut.Panel2.Controls.Add(this.label4);
            this._scFolderShotcut.Panel2.Controls.Add(this.toolStrip1);
            // 
            // _labFolderShortcut
            // 
            this._labFolderShortcut.BackColor = System.Drawing.SystemColors.ActiveCaption;
            resources.ApplyResources(this._labFolderShortcut, "_labFolderShortcut");
            this._labFolderShortcut.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this._labFolderShortcut.Name = "_labFolderShortcut";
            this._labFolderShortcut.Click += new System.EventHandler(this._labFolderShortcut_Click);
            this._labFolderShortcut.Paint += new System.Windows.Forms.PaintEventHandler(this._labFolderShortcut_Paint);
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.SystemColors.Window;
            this.panel2.Controls.Add(this._tvFolderShotcut);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // _tvFolderShotcut
            // 
            this._tvFolderShotcut.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this._tvFolderShotcut.ContextMenuStrip = this._cmsResourceTreeView;
            resources.ApplyResources(this._tvFolderShotcut, "_tvFolderShotcut");
            this._tvFolderShotcut.HideSelection = false;
            this._tvFolderShotcut.ImageList = this._imageProvider;
            this._tvFolderShotcut.Name = "_tvFolderShotcut";
            this._tvFolderShotcut.ShowNodeToolTips = true;
            this._tvFolderShotcut.MouseClick += new System.Windows.Forms.MouseEventHandler(this._resourceTreeView_MouseClick);
            this._tvFolderShotcut.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this._resourceTreeView_BeforeExpand);
            this._tvFolderShotcut.Enter += new System.EventHandler(this._resourceTreeView_Enter);
            this._tvFolderShotcut.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this._resourceTreeView_AfterSelect);
            // 
            // label4
            // 
            this.label4.BackColor = System.Drawing.SystemColors.ButtonShadow;
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._tsbAddFolderShotcut,
            this._tsbRemoveFolderShotcut});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // _tsbAddFolderShotcut
            // 
            resources.ApplyResources(this._tsbAddFolderShotcut, "_tsbAddFolderShotcut");
            this._tsbAddFolderShotcut.Name = "_tsbAddFolderShotcut";
            this._tsbAddFolderShotcut.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _tsbRemoveFolderShotcut
            // 
            resources.ApplyResources(this._tsbRemoveFolderShotcut, "_tsbRemoveFolderShotcut");
            this._tsbRemoveFolderShotcut.Name = "_tsbRemoveFolderShotcut";
            this._tsbRemoveFolderShotcut.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _toolStripMain
            // 
            resources.ApplyResources(this._toolStripMain, "_toolStripMain");
            this._toolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this._toolStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._tsbImportResource,
            this._tsbExportResource,
            this.toolStripSeparator2,
            this._tsbPrintMetadata,
            this._tsbPublishMetadata,
            this.toolStripSeparator1,
            this._tsbUpdateAutoField,
            this._tsbUpdateAll,
            this._tsbEditMetadata,
            this._tsbMakeTemplate,
            this.toolStripSeparator13,
            this._tsbMetadataOptions,
            this._tsbHelp,
            this.toolStripLabel3,
            this._tsllLearnMore,
            this.toolStripSeparator6,
            this._tslBlank});
            this._toolStripMain.Name = "_toolStripMain";
            // 
            // _tsbImportResource
            // 
            resources.ApplyResources(this._tsbImportResource, "_tsbImportResource");
            this._tsbImportResource.Name = "_tsbImportResource";
            this._tsbImportResource.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _tsbExportResource
            // 
            resources.ApplyResources(this._tsbExportResource, "_tsbExportResource");
            this._tsbExportResource.Name = "_tsbExportResource";
            this._tsbExportResource.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // _tsbPrintMetadata
            // 
            resources.ApplyResources(this._tsbPrintMetadata, "_tsbPrintMetadata");
            this._tsbPrintMetadata.Name = "_tsbPrintMetadata";
            this._tsbPrintMetadata.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _tsbPublishMetadata
            // 
            resources.ApplyResources(this._tsbPublishMetadata, "_tsbPublishMetadata");
            this._tsbPublishMetadata.Name = "_tsbPublishMetadata";
            this._tsbPublishMetadata.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // _tsbUpdateAutoField
            // 
            resources.ApplyResources(this._tsbUpdateAutoField, "_tsbUpdateAutoField");
            this._tsbUpdateAutoField.Name = "_tsbUpdateAutoField";
            this._tsbUpdateAutoField.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _tsbUpdateAll
            // 
            resources.ApplyResources(this._tsbUpdateAll, "_tsbUpdateAll");
            this._tsbUpdateAll.Name = "_tsbUpdateAll";
            this._tsbUpdateAll.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _tsbEditMetadata
            // 
            resources.ApplyResources(this._tsbEditMetadata, "_tsbEditMetadata");
            this._tsbEditMetadata.Name = "_tsbEditMetadata";
            this._tsbEditMetadata.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _tsbMakeTemplate
            // 
            resources.ApplyResources(this._tsbMakeTemplate, "_tsbMakeTemplate");
            this._tsbMakeTemplate.Name = "_tsbMakeTemplate";
            this._tsbMakeTemplate.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // toolStripSeparator13
            // 
            this.toolStripSeparator13.Name = "toolStripSeparator13";
            resources.ApplyResources(this.toolStripSeparator13, "toolStripSeparator13");
            // 
            // _tsbMetadataOptions
            // 
            this._tsbMetadataOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this._tsbMetadataOptions, "_tsbMetadataOptions");
            this._tsbMetadataOptions.Name = "_tsbMetadataOptions";
            this._tsbMetadataOptions.Click += new System.EventHandler(this._tsbMetadataOptions_Click);
            this._tsbMetadataOptions.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _tsbHelp
            // 
            this._tsbHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this._tsbHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this._tsbHelp, "_tsbHelp");
            this._tsbHelp.Name = "_tsbHelp";
            this._tsbHelp.Click += new System.EventHandler(this._tsbHelp_Click);
            this._tsbHelp.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // toolStripLabel3
            // 
            this.toolStripLabel3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripLabel3.Name = "toolStripLabel3";
            resources.ApplyResources(this.toolStripLabel3, "toolStripLabel3");
            // 
            // _tsllLearnMore
            // 
            this._tsllLearnMore.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            resources.ApplyResources(this._tsllLearnMore, "_tsllLearnMore");
            this._tsllLearnMore.IsLink = true;
            this._tsllLearnMore.Name = "_tsllLearnMore";
            this._tsllLearnMore.Click += new System.EventHandler(this._tsllLearnMore_Click);
            this._tsllLearnMore.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            resources.ApplyResources(this.toolStripSeparator6, "toolStripSeparator6");
            // 
            // _tslBlank
            // 
            this._tslBlank.Name = "_tslBlank";
            resources.ApplyResources(this._tslBlank, "_tslBlank");
            // 
            // _scMainContainer
            // 
            resources.ApplyResources(this._scMainContainer, "_scMainContainer");
            this._scMainContainer.Name = "_scMainContainer";
            // 
            // _scMainContainer.Panel1
            // 
            this._scMainContainer.Panel1.Controls.Add(this._scLeftSide);
            // 
            // _scMainContainer.Panel2
            // 
            this._scMainContainer.Panel2.Controls.Add(this.tableLayoutPanel2);
            this._scMainContainer.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this._scMainContainer_SplitterMoved);
            // 
            // _scLeftSide
            // 
            resources.ApplyResources(this._scLeftSide, "_scLeftSide");
            this._scLeftSide.Name = "_scLeftSide";
            // 
            // _scLeftSide.Panel1
            // 
            this._scLeftSide.Panel1.Controls.Add(this.tableLayoutPanel4);
            // 
            // _scLeftSide.Panel2
            // 
            this._scLeftSide.Panel2.Controls.Add(this.tableLayoutPanel5);
            this._scLeftSide.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this._scLeftSide_SplitterMoved);
            // 
            // tableLayoutPanel4
            // 
            resources.ApplyResources(this.tableLayoutPanel4, "tableLayoutPanel4");
            this.tableLayoutPanel4.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel4.Controls.Add(this._scCurrentDrawing, 0, 0);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            // 
            // tableLayoutPanel5
            // 
            resources.ApplyResources(this.tableLayoutPanel5, "tableLayoutPanel5");
            this.tableLayoutPanel5.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel5.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel5.Controls.Add(this._scFolderShotcut, 0, 0);
            this.tableLayoutPanel5.Name = "tableLayoutPanel5";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Controls.Add(this._tcRightSide, 0, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // _tcRightSide
            // 
            this._tcRightSide.TabPages.Add(this._tpMetadataPage);
            this._tcRightSide.TabPages.Add(this._tpSummaryPage);
            this._tcRightSide.Alignment = System.Windows.Forms.TabAlignment.Top;
            this._tcRightSide.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            resources.ApplyResources(this._tcRightSide, "_tcRightSide");
            this._tcRightSide.Name = "_tcRightSide";
            this._tcRightSide.SelectedIndex = 0;
            this._tcRightSide.TabHeight = 20;
            // 
            // _tpMetadataPage
            // 
            resources.ApplyResources(this._tpMetadataPage, "_tpMetadataPage");
            this._tpMetadataPage.Name = "_tpMetadataPage";
            this._tpMetadataPage.State = Autodesk.Map.Metadata.Common.UI.TabStripPageState.Normal;
            // 
            // _tpSummaryPage
            // 
            resources.ApplyResources(this._tpSummaryPage, "_tpSummaryPage");
            this._tpSummaryPage.Name = "_tpSummaryPage";
            this._tpSummaryPage.State = Autodesk.Map.Metadata.Common.UI.TabStripPageState.Normal;
            // 
            // _tlpMetadata
            // 
            resources.ApplyResources(this._tlpMetadata, "_tlpMetadata");
            this._tlpMetadata.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpMetadata.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this._tlpMetadata.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpMetadata.Controls.Add(this._tsMetadataPage, 0, 0);
            this._tlpMetadata.Controls.Add(this._metadataBrowser, 0, 1);
            this._tlpMetadata.Name = "_tlpMetadata";
            // 
            // _tsMetadataPage
            // 
            this._tsMetadataPage.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(this._tsMetadataPage, "_tsMetadataPage");
            this._tsMetadataPage.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this._tsMetadataPage.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabel1,
            this._tscbbStylesheet,
            this._tsbMoreMetadata});
            this._tsMetadataPage.Name = "_tsMetadataPage";
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
            // 
            // _tscbbStylesheet
            // 
            this._tscbbStylesheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._tscbbStylesheet.Name = "_tscbbStylesheet";
            resources.ApplyResources(this._tscbbStylesheet, "_tscbbStylesheet");
            this._tscbbStylesheet.SelectedIndexChanged += new System.EventHandler(this._tscbbStylesheet_SelectedIndexChanged);
            // 
            // _tsbMoreMetadata
            // 
            this._tsbMoreMetadata.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            resources.ApplyResources(this._tsbMoreMetadata, "_tsbMoreMetadata");
            this._tsbMoreMetadata.Name = "_tsbMoreMetadata";
            this._tsbMoreMetadata.MouseEnter += new System.EventHandler(this.ToolStrip_Focus);
            // 
            // _metadataBrowser
            // 
            resources.ApplyResources(this._metadataBrowser, "_metadataBrowser");
            this._metadataBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this._metadataBrowser.Name = "_metadataBrowser";
            this._metadataBrowser.ScriptErrorsSuppressed = true;
            // 
            // _tlpSummary
            // 
            resources.ApplyResources(this._tlpSummary, "_tlpSummary");
            this._tlpSummary.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this._tlpSummary.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpSummary.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this._tlpSummary.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpSummary.Controls.Add(this._panelSummary, 1, 1);
            this._tlpSummary.Name = "_tlpSummary";
            // 
            // _panelSummary
            // 
            resources.ApplyResources(this._panelSummary, "_panelSummary");
            this._panelSummary.Controls.Add(this._tlpSummaryInner);
            this._panelSummary.Name = "_panelSummary";
            // 
            // _tlpSummaryInner
            // 
            resources.ApplyResources(this._tlpSummaryInner, "_tlpSummaryInner");
            this._tlpSummaryInner.Controls.Add(this.pictureBoxFile, 0, 0);
            this._tlpSummaryInner.Controls.Add(this.textBoxFileName, 1, 0);
            this._tlpSummaryInner.Controls.Add(this.groupBox1, 0, 1);
            this._tlpSummaryInner.Controls.Add(this.groupBox4, 0, 11);
            this._tlpSummaryInner.Controls.Add(this.labelFileType, 0, 2);
            this._tlpSummaryInner.Controls.Add(this.labelFileTypeValue, 2, 2);
            this._tlpSummaryInner.Controls.Add(this.checkBoxArchive, 4, 12);
            this._tlpSummaryInner.Controls.Add(this.groupBox3, 0, 7);
            this._tlpSummaryInner.Controls.Add(this.checkBoxHidden, 3, 12);
            this._tlpSummaryInner.Controls.Add(this.labelDescription, 0, 3);
            this._tlpSummaryInner.Controls.Add(this.checkBoxReadOnly, 2, 12);
            this._tlpSummaryInner.Controls.Add(this.labelDescriptionValue, 2, 3);
            this._tlpSummaryInner.Controls.Add(this.labelAttribute, 0, 12);
            this._tlpSummaryInner.Controls.Add(this.groupBox2, 0, 4);
            this._tlpSummaryInner.Controls.Add(this.labelLocation, 0, 5);
            this._tlpSummaryInner.Controls.Add(this.labelLocationValue, 2, 5);
            this._tlpSummaryInner.Controls.Add(this.labelAccessValue, 2, 10);
            this._tlpSummaryInner.Controls.Add(this.labelSize, 0, 6);
            this._tlpSummaryInner.Controls.Add(this.labelAccessed, 0, 10);
            this._tlpSummaryInner.Controls.Add(this.labelSizeValue, 2, 6);
            this._tlpSummaryInner.Controls.Add(this.labelModifiedValue, 2, 9);
            this._tlpSummaryInner.Controls.Add(this.labelCreated, 0, 8);
            this._tlpSummaryInner.Controls.Add(this.labelModified, 0, 9);
            this._tlpSummaryInner.Controls.Add(this.labelCreatedValue, 2, 8);
            this._tlpSummaryInner.Name = "_tlpSummaryInner";
            // 
            // pictureBoxFile
            // 
            resources.ApplyResources(this.pictureBoxFile, "pictureBoxFile");
            this.pictureBoxFile.Name = "pictureBoxFile";
            this.pictureBoxFile.TabStop = false;
            // 
            // textBoxFileName
            // 
            this.textBoxFileName.BackColor = System.Drawing.Color.White;
            this._tlpSummaryInner.SetColumnSpan(this.textBoxFileName, 4);
            resources.ApplyResources(this.textBoxFileName, "textBoxFileName");
            this.textBoxFileName.Name = "textBoxFileName";
            this.textBoxFileName.ReadOnly = true;
            // 
            // groupBox1
            // 
            this._tlpSummaryInner.SetColumnSpan(this.groupBox1, 5);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // groupBox4
            // 
            this._tlpSummaryInner.SetColumnSpan(this.groupBox4, 5);
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // labelFileType
            // 
            resources.ApplyResources(this.labelFileType, "labelFileType");
            this._tlpSummaryInner.SetColumnSpan(this.labelFileType, 2);
            this.labelFileType.Name = "labelFileType";
            // 
            // labelFileTypeValue
            // 
            resources.ApplyResources(this.labelFileTypeValue, "labelFileTypeValue");
            this._tlpSummaryInner.SetColumnSpan(this.labelFileTypeValue, 3);
            this.labelFileTypeValue.Name = "labelFileTypeValue";
            // 
            // checkBoxArchive
            // 
            resources.ApplyResources(this.checkBoxArchive, "checkBoxArchive");
            this.checkBoxArchive.Name = "checkBoxArchive";
            this.checkBoxArchive.UseVisualStyleBackColor = true;
            // 
            // groupBox3
            // 
            this._tlpSummaryInner.SetColumnSpan(this.groupBox3, 5);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // checkBoxHidden
            // 
            resources.ApplyResources(this.checkBoxHidden, "checkBoxHidden");
            this.checkBoxHidden.Name = "checkBoxHidden";
            this.checkBoxHidden.UseVisualStyleBackColor = true;
            // 
            // labelDescription
            // 
            resources.ApplyResources(this.labelDescription, "labelDescription");
            this._tlpSummaryInner.SetColumnSpan(this.labelDescription, 2);
            this.labelDescription.Name = "labelDescription";
            // 
            // checkBoxReadOnly
            // 
            resources.ApplyResources(this.checkBoxReadOnly, "checkBoxReadOnly");
            this.checkBoxReadOnly.Name = "checkBoxReadOnly";
            this.checkBoxReadOnly.UseVisualStyleBackColor = true;
            // 
            // labelDescriptionValue
            // 
            resources.ApplyResources(this.labelDescriptionValue, "labelDescriptionValue");
            this._tlpSummaryInner.SetColumnSpan(this.labelDescriptionValue, 3);
            this.labelDescriptionValue.Name = "labelDescriptionValue";
            // 
            // labelAttribute
            // 
            resources.ApplyResources(this.labelAttribute, "labelAttribute");
            this.labelAttribute.Name = "labelAttribute";
            // 
            // groupBox2
            // 
            this._tlpSummaryInner.SetColumnSpan(this.groupBox2, 5);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // labelLocation
            // 
            resources.ApplyResources(this.labelLocation, "labelLocation");
            this._tlpSummaryInner.SetColumnSpan(this.labelLocation, 2);
            this.labelLocation.Name = "labelLocation";
            // 
            // labelLocationValue
            // 
            resources.ApplyResources(this.labelLocationValue, "labelLocationValue");
            this._tlpSummaryInner.SetColumnSpan(this.labelLocationValue, 3);
            this.labelLocationValue.Name = "labelLocationValue";
            // 
            // labelAccessValue
            // 
            resources.ApplyResources(this.labelAccessValue, "labelAccessValue");
            this.labelAccessValue.Name = "labelAccessValue";
            // 
            // labelSize
            // 
            resources.ApplyResources(this.labelSize, "labelSize");
            this._tlpSummaryInner.SetColumnSpan(this.labelSize, 2);
            this.labelSize.Name = "labelSize";
            // 
            // labelAccessed
            // 
            resources.ApplyResources(this.labelAccessed, "labelAccessed");
            this.labelAccessed.Name = "labelAccessed";
            // 
            // labelSizeValue
            // 
            resources.ApplyResources(this.labelSizeValue, "labelSizeValue");
            this._tlpSummaryInner.SetColumnSpan(this.labelSizeValue, 3);
            this.labelSizeValue.Name = "labelSizeValue";
            // 
            // labelModifiedValue
            // 
            resources.ApplyResources(this.labelModifiedValue, "labelModifiedValue");
            this.labelModifiedValue.Name = "labelModifiedValue";
            // 
            // labelCreated
            // 
            resources.ApplyResources(this.labelCreated, "labelCreated");
            this.labelCreated.Name = "labelCreated";
            // 
            // labelModified
            // 
            resources.ApplyResources(this.labelModified, "labelModified");
            this.labelModified.Name = "labelModified";
            // 
            // labelCreatedValue
            // 
            resources.ApplyResources(this.labelCreatedValue, "labelCreatedValue");
            this.labelCreatedValue.Name = "labelCreatedValue";
            // 
            // _tlpMain
            // 
            resources.ApplyResources(this._tlpMain, "_tlpMain");
            this._tlpMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this._tlpMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpMain.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this._tlpMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this._tlpMain.Controls.Add(this._toolStripMain, 1, 0);
            this._tlpMain.Controls.Add(this._scMainContainer, 1, 1);
            this._tlpMain.Name = "_tlpMain";
            // 
            // MetadataViewer
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._tlpMetadata);
            this.Controls.Add(this._tlpMain);
            this.Controls.Add(this._tlpSummary);
            this.Name = "MetadataViewer";
            this._scCurrentDrawing.Panel1.ResumeLayout(false);
            this._scCurrentDrawing.Panel2.ResumeLayout(false);
            this._scCurrentDrawing.Panel2.PerformLayout();
            this._scCurrentDrawing.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this._cmsResourceTreeView.ResumeLayout(false);
            this._scFolderShotcut.Panel1.ResumeLayout(false);
            this._scFolderShotcut.Panel2.ResumeLayout(false);
            this._scFolderShotcut.Panel2.PerformLayout();
            this._scFolderShotcut.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this._toolStripMain.ResumeLayout(false);
            this._toolStripMain.PerformLayout();
            this._scMainContainer.Panel1.ResumeLayout(false);
            this._scMainContainer.Panel2.ResumeLayout(false);
            this._scMainContainer.ResumeLayout(false);
            this._scLeftSide.Panel1.ResumeLayout(false);
            this._scLeftSide.Panel2.ResumeLayout(false);
            this._scLeftSide.ResumeLayout(false);
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel5.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this._tcRightSide.ResumeLayout(false);
            this._tlpMetadata.ResumeLayout(false);
            this._tlpMetadata.PerformLayout();
            this._tsMetadataPage.ResumeLayout(false);
            this._tsMetadataPage.PerformLayout();
            this._tlpSummary.ResumeLayout(false);
            this._tlpSummary.PerformLayout();
            this._panelSummary.ResumeLayout(false);
            this._panelSummary.PerformLayout();
            this._tlpSummaryInner.ResumeLayout(false);
            this._tlpSummaryInner.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxFile)).EndInit();
            this._tlpMain.ResumeLayout(false);
            this._tlpMain.PerformLayout();
            this.ResumeLayout(false);

        }
    }
}
