/*
 * A Windows Forms dialog that edits one Metadata XML document through a strip of tabs, one per
 * section. Each tab holds a property tree view filled by the specialization handler from a shared
 * root node. Tab views are built lazily, on first selection or when audit or highlight needs every
 * tab. Setting Metadata rebinds the root node to the document content and, once InitializeUI has
 * run, resets the tabs through UpdateUI. Any edit enables the Apply button, and Apply or OK raises
 * EditCommitted. Closing only hides the form, after asking for confirmation if changes are
 * pending.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Xml.Schema;

using Autodesk.Gis.Map.ToolUtils;

using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;
using Autodesk.Map.Metadata.Dialog;
using System.Drawing;
using System.Xml;

namespace Autodesk.Map.Metadata
{
  public class MetadataEditor : Form
  {
    #region Private fields

    // miscellaneous info
    private bool[] _initializedFlag;
    /// <summary>
    /// Indexed by tab position. An entry stays null until InitializeTab builds that tab, so loops
    /// over all entries either build them first or check for null.
    /// </summary>
    private MetadataPropertyTreeView[] _treeViewList;
    /// <summary>
    /// The node whose descriptor is currently shown. UpdateUI resets it to null so the next cell
    /// change shows a descriptor again.
    /// </summary>
    private MetadataPropertyTreeNode _oldSelectedNode;
    private MetadataPropertyTreeView _currentPropertyTreeView;
    /// <summary>
    /// Hidden tree view that only parents the root node; it is not placed on the form here.
    /// </summary>
    private PropertyTreeView _internalView;
    /// <summary>
    /// Set once by InitializeUI. Before that, the Metadata setter skips refreshing the UI and cell
    /// changes are ignored.
    /// </summary>
    private bool _isEditorInitializaed;
    /// <summary>
    /// Per tab, true once InitializeTab has built its tree view.
    /// </summary>
    private bool[] _treeViewInitialized;

    // child controls
    private SplitContainer _splitContainer;
    /// <summary>
    /// Lives in the lower split panel and shows the descriptor for the selected tab or row.
    /// </summary>
    private ElementDescriptorViewer _descriptorViewer;

    // parameters for template and update auto
    private Metadata _metadata;
    private MetadataPropertyTreeNode _rootNode;
    private IMetadataSpecializationHandler _handler;
    private XmlService _xmlService;
    private MetadataService _metadataService;
    /// <summary>
    /// Dropped when the form is hidden. While it is null, Update Auto raises the UpdateAuto event
    /// instead of applying values itself.
    /// </summary>
    private IDictionary<string, object> _variables;
    /// <summary>
    /// Base name for the template name suggested by Make Template.
    /// </summary>
    private string _defaultTemplateName;
    #endregion

    #region Designer fields
    private IContainer components;
    private ToolStrip _metadataEditorToolStrip;
    private ToolStripLabel _toolStripLabel1;
    private ToolStripButton _tsbAudit;
    private ToolStripLabel _tslBlank;
    private ToolStripSeparator _toolStripSeparator1;
    private ToolStripSeparator _toolStripSeparator2;
    private ToolStripButton _tsbExpandAll;
    private ToolStripButton _tsbCollapseAll;
    private ToolStripComboBox _tscbTemplate;
    private ToolStripButton _tsbImport;
    private ToolStripButton _tsbMakeTemplate;
    private ToolStripButton _tsbHighlight;
    private Button _btnHelp;
    private Button _btnHide;
    private ToolStripButton _tsbUpdateAuto;
    private Button _btnOk;
    private Button _btnApply;
    private Label _labSeparator;
    private Panel _mainPanel;
    private TabStrip _metadataTabStrip;
    private TableLayoutPanel _tlpMain;
    #endregion

    #region Events
    // metadata committed
    public event MetadataEditEventHandler EditCommitted;

    // update auto
    public event MetadataEditEventHandler UpdateAuto;
    #endregion

    #region Constructors
    /// <summary>
    /// Requires a service whose CurrentProfile is set. The template combo always starts with a
    /// "none" item that has an empty path, and the template handler ignores that item.
    /// </summary>
    internal MetadataEditor(MetadataService metadataService)
    {
        _metadataService = metadataService;

        // UI setup
        InitializeComponent();

        // internal data initialization
        _internalView = new PropertyTreeView();

        // sub component initialization
        _descriptorViewer = new ElementDescriptorViewer();
        _descriptorViewer.Dock = DockStyle.Fill;

        // initialize splitter
        _splitContainer = new SplitContainer();
        // Fixing Panel2 keeps the descriptor pane's height constant on resize, so the tree gets
        // any extra space.
        _splitContainer.FixedPanel = FixedPanel.Panel2;
        _splitContainer.Dock = DockStyle.Fill;
        _splitContainer.Orientation = Orientation.Horizontal;
        _splitContainer.BorderStyle = BorderStyle.None;
        _splitContainer.Panel1.Padding = new Padding(2, 0,0,0);
        _splitContainer.Panel1.BackColor = SystemColors.Window;
        _splitContainer.Panel2.Padding = new Padding(2, 0, 0, 0);

        // The split container is not yet in any tab. UpdateUI or a tab change moves it into the
        // selected tab page.
        _splitContainer.Panel2.Controls.Add(_descriptorViewer);

        // init template combobox
        _tscbTemplate.Items.Clear();
        MetadataTemplate item1 = new MetadataTemplate();
        item1.Name = ResourceMgr.Instance.GetString("MetadataEditorTemplateItemNone");
        item1.Path = string.Empty;
        _tscbTemplate.Items.Add(item1);

        if (_metadataService.CurrentProfile.MetadataTemplateSet != null)
        {
            _tscbTemplate.Items.AddRange(_metadataService.CurrentProfile.MetadataTemplateSet.MetadataTemplate.ToArray());
        }

        // Selecting the "none" item may raise SelectedIndexChanged. Its handler loads nothing for
        // an empty path, and EndAllEditing copes with the not-yet-created view list.
        _tscbTemplate.SelectedIndex = 0;
        UpdateTemplateComboboxWidth();

        this.Icon = Icons.MapIcon;
    }

    #endregion

    #region Public properties

    public Metadata Metadata
    {
      get
      {
        return _metadata;
      }
      // A null value is replaced by a new document from CreateMetadata(null). Reading RootNode
      // here builds the root node on first use, so XmlService must already be set.
      set
      {
        if (value == null)
        {
          _metadata = _metadataService.CreateMetadata(null);
        }
        else
        {
          _metadata = value;
        }

        RootNode.RootEditElement = _metadata.Content;
        RootNode.EditElement = _metadata.Content;

        if (_isEditorInitializaed)
        {
          // Update UI
          UpdateUI();
        }
      }
    }

    /// <summary>
    /// Gets property tree root node
    /// </summary>
    public MetadataPropertyTreeNode RootNode
    {
      // Built once, on first access. It looks up the schema element for RootQName and uses the
      // handler from MetadataService.Instance, not the Handler property. The node is added to the
      // hidden view before GenerateSubNodes runs.
      get
      {
        if (_rootNode == null)
        {
          _rootNode = new MetadataPropertyTreeNode(
              XmlService,
              (XmlSchemaParticle)XmlService.FindSchemaElement(this.MetadataService.RootQName),
              MetadataService.Instance.Handler)
          {
          };
          _internalView.Nodes.Add(_rootNode);
          _rootNode.GenerateSubNodes();
        }

        return _rootNode;
      }
    }

    /// <summary>
    /// Gets or sets specialization handler
    /// </summary>
    internal IMetadataSpecializationHandler Handler
    {
      get
      {
        return _handler;
      }
      // Also handed to the hidden view. Tab views built later take the handler current at build
      // time; views already built keep the one they were given.
      set
      {
        _handler = value;
        _internalView.Handler = _handler;
      }
    }

    /// <summary>
    /// Gets or sets metadata XML service
    /// </summary>
    internal XmlService XmlService
    {
      get
      {
        return _xmlService;
      }
      set
      {
        _xmlService = value;
      }
    }

    /// <summary>
    /// Gets or sets the metadata service
    /// </summary>
    internal MetadataService MetadataService
    {
      get
      {
        return _metadataService;
      }
      set
      {
        _metadataService = value;
      }
    }

    /// <summary>
    /// Gets or sets a dictionary of the variables and their running-time calculated values
    /// </summary>
    public IDictionary<string, object> Variables
    {
      get
      {
        return _variables;
      }
      // Cleared whenever the form is hidden, so it must be set again before each showing.
      set
      {
        _variables = value;
      }
    }

    public string DefaultTemplateName
    {
      get
      {
        return _defaultTemplateName;
      }
      set
      {
        _defaultTemplateName = value;
      }
    }
    #endregion

    #region Promotion public methods

    /// <summary>
    /// Runs once; later calls return at once. Tab titles come from the handler, and the three
    /// per-tab arrays are sized to match. Only the first tab's view is built here; the rest are
    /// built on first use.
    /// </summary>
    public void InitializeUI()
    {
      if (_isEditorInitializaed)
      {
        return;
      }

      this._metadataTabStrip.SuspendLayout();
      this._metadataTabStrip.TabPages.Clear();

      string[] treeViewTabNames = _handler.GetMetadtaTabTitles(RootNode);

      _initializedFlag = new bool[treeViewTabNames.Length];
      _treeViewInitialized = new bool[treeViewTabNames.Length];
      _treeViewList = new MetadataPropertyTreeView[treeViewTabNames.Length];
      for (int i = 0; i < treeViewTabNames.Length; ++i)
      {
        _metadataTabStrip.TabPages.Add(treeViewTabNames[i]);
      }

      if (_metadataTabStrip.TabPages.Count > 0)
      {
        InitializeTab(0);
        _metadataTabStrip.SelectedIndex = 0;
        _currentPropertyTreeView = _treeViewList[0];
      }

      this._metadataTabStrip.ResumeLayout();
      _isEditorInitializaed = true;

      UpdateUI();

      // Leaves about 108 pixels for the descriptor pane. For example, a container 400 pixels high
      // gets a splitter distance of 292. Shorter containers keep their default split.
      if (_splitContainer.Height > 108)
      {
        _splitContainer.SplitterDistance = _splitContainer.Height - 108;
      }
      
      // remains unchanged
      this._btnApply.Enabled = false;
    }

    /// <summary>
    /// Builds the tree view for tab ndx and wires its events to this form. _treeViewList must
    /// already be sized by InitializeUI. The view is stored before the handler fills it with that
    /// tab's nodes from the root node. Calling this again for the same index replaces the stored
    /// view.
    /// </summary>
    public void InitializeTab(int ndx)
    {
      MetadataPropertyTreeView metadataTreeView = new MetadataPropertyTreeView(XmlService);
      metadataTreeView.ColumnHeadersVisible = false;
      metadataTreeView.ShowLines = false;
      metadataTreeView.Dock = DockStyle.Fill;
      metadataTreeView.BorderStyle = BorderStyle.None;
      metadataTreeView.Handler = _handler;

      // Register events
      metadataTreeView.NodeOverviewContentNeeded += new PropertyTreeViewNodeOverviewContentNeededEventHandler(this.metadataTreeView_NodeOverviewContentNeeded);
      metadataTreeView.CurrentNodeCellChanged += new EventHandler(metadataTreeView_CurrentNodeCellChanged);
      metadataTreeView.NodeValueChanged += new DataGridViewCellValueEventHandler(metadataTreeView_NodeValueChanged);
      metadataTreeView.AfterAdd += new PropertyTreeNodeEventHandler(metadataTreeView_AfterAdd);
      metadataTreeView.AfterRemove += new PropertyTreeNodeEventHandler(metadataTreeView_AfterRemove);
      metadataTreeView.NodeCellClick += new DataGridViewCellEventHandler(metadataTreeView_NodeCellClick);

      _treeViewList[ndx] = metadataTreeView;
        _handler.FillMetadataTabNodes(RootNode, ndx, metadataTreeView.Nodes);


      metadataTreeView.Expand();

      _treeViewInitialized[ndx] = true;
    }

    #endregion

    #region Control events

    void metadataTreeView_NodeCellClick(object sender, DataGridViewCellEventArgs e)
    {
      
    }

    /// <summary>
    /// Removing or adding a node counts as an unsaved change.
    /// </summary>
    void metadataTreeView_AfterRemove(object sender, PropertyTreeNodeEventArgs e)
    {
      _btnApply.Enabled = true;
    }

    void metadataTreeView_AfterAdd(object sender, PropertyTreeNodeEventArgs e)
    {
      _btnApply.Enabled = true;
    }

    /// <summary>
    /// Resets every tab's reinit flag and error state, then selects the first tab, builds it if
    /// needed and moves the shared split container into it. It reads _initializedFlag, so
    /// InitializeUI must have run first.
    /// </summary>
    void UpdateUI()
    {
      _oldSelectedNode = null;

      for (int i = 0; i < this._initializedFlag.Length; ++i)
      {
        this._initializedFlag[i] = false;
        this._metadataTabStrip.TabPages[i].State = TabStripPageState.Normal;
      }

      // Only the tab bar is repainted, which clears any error marks left by a previous audit.
      this._metadataTabStrip.Invalidate(this._metadataTabStrip.TabBarBounds);

      if (this._metadataTabStrip.TabPages.Count > 0)
      {
        int index = 0;
        this._metadataTabStrip.SelectedIndex = index;
        this.UpdateTabStripPageContent(index);
        _currentPropertyTreeView = _treeViewList[index];
        // There is only one split container. Adding it to the selected page's controls moves it
        // out of whichever page held it before.
        _splitContainer.Panel1.Controls.Clear();
        _splitContainer.Panel1.Controls.Add(_currentPropertyTreeView);

        this._metadataTabStrip.TabPages[index].Controls.Clear();
        this._metadataTabStrip.TabPages[index].Controls.Add(_splitContainer);

        // Bind metadata descriptor for the first tab based on tab title
        string[] tabTitles = _handler.GetMetadtaTabs(RootNode);
        if (_metadataService.ElementDescriptors.ContainsKey(tabTitles[0]))
          this._descriptorViewer.SetDescriptor(_metadataService.ElementDescriptors[tabTitles[0]]);
      }
    }

    /// <summary>
    /// Pending cell edits are committed before the views are swapped, so an edit in the old tab is
    /// kept. An index of -1, meaning no selection, does nothing.
    /// </summary>
    private void _metadataTabStrip_SelectedIndexChanged(object sender, EventArgs e)
    {
      EndAllEditing();
      int index = _metadataTabStrip.SelectedIndex;

      if (index >= 0)
      {
        this.UpdateTabStripPageContent(index);
        _currentPropertyTreeView = _treeViewList[index];
        _splitContainer.Panel1.Controls.Clear();
        _splitContainer.Panel1.Controls.Add(_currentPropertyTreeView);

        this._metadataTabStrip.TabPages[index].Controls.Clear();
        this._metadataTabStrip.TabPages[index].Controls.Add(_splitContainer);

        // Bind metadata descriptor based on tab title
        string[] tabTitles = _handler.GetMetadtaTabs(RootNode);
        if (_metadataService.ElementDescriptors.ContainsKey(tabTitles[index]))
          this._descriptorViewer.SetDescriptor(_metadataService.ElementDescriptors[tabTitles[index]]);
      }
    }

    void metadataTreeView_NodeValueChanged(object sender, DataGridViewCellValueEventArgs e)
    {
      if (!_btnApply.Enabled)
      {
        _btnApply.Enabled = true;
      }
    }

    /// <summary>
    /// Shows the descriptor of the node on the current row. If the row differs from the remembered
    /// node, the node is looked up and curIndex is set to -1 so the early return below cannot fire.
    /// For example, moving from row 3 to row 5 looks up row 5 and shows its descriptor. Moving
    /// between columns on row 5 matches the remembered row and returns without changing anything.
    /// If the row holds no MetadataPropertyTreeNode, the viewer is cleared.
    /// </summary>
    void metadataTreeView_CurrentNodeCellChanged(object sender, EventArgs e)
    {
      if (_isEditorInitializaed)
      {
        int curIndex = _currentPropertyTreeView.DataGridView.CurrentCellAddress.Y;

        if (_oldSelectedNode == null || _oldSelectedNode.RowIndex != curIndex)
        {
          _oldSelectedNode = _currentPropertyTreeView.GetPropertyTreeNode(curIndex) as MetadataPropertyTreeNode;
          curIndex = -1;
        }

        if (_oldSelectedNode != null && _oldSelectedNode.RowIndex == curIndex)
        {
          return;
        }

        if (_oldSelectedNode != null)
        {
          this._descriptorViewer.SetDescriptor(_oldSelectedNode.Descriptor);
        }
        else
        {
          this._descriptorViewer.ClearDescriptor();
        }
      }
    }

    void metadataTreeView_NodeOverviewContentNeeded(object sender, PropertyTreeViewNodeOverviewContentNeededEventArgs e)
    {
      e.Content = _handler.GetMetadataOverviewContent(this.Metadata, e.Node);
    }

    private void _tsbExpandAll_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      // Commits pending edits, then acts on the selected tab's view, which was built when that tab
      // was selected.
      PropertyTreeView treeView = _treeViewList[_metadataTabStrip.SelectedIndex];
      treeView.Expand();
    }

    private void _tsbCollapseAll_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      PropertyTreeView treeView = _treeViewList[_metadataTabStrip.SelectedIndex];
      treeView.Collapse();
    }

    /// <summary>
    /// Builds every tab first, so no _treeViewList entry is null and unvisited tabs have their
    /// Valid flags reset. It then audits each tab's tree and marks failing tabs with the error
    /// state.
    /// </summary>
    private void _tsbAudit_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      this.UpdateTabStripContent();

      for (int i = 0; i < _treeViewList.Length; ++i)
      {
        if (!AuditPropertyTreeNode(_treeViewList[i].RootNode))
        {
          this._metadataTabStrip.TabPages[i].State = TabStripPageState.Error;
        }
        else
        {
          this._metadataTabStrip.TabPages[i].State = TabStripPageState.Normal;
        }
      }

      this._metadataTabStrip.Invalidate();
    }

    /// <summary>
    /// Recursively walk over the property tree and element tree,
    /// check if the root node is valid
    /// </summary>
    /// <param name="node">the root node</param>
    /// <returns>valid or not</returns>
    private bool ValidatePropertyTreeNode(PropertyTreeNode node)
    {
      // Applies the same rules as AuditPropertyTreeNode but only returns the result, without
      // touching the nodes' Valid or ErrorMessage.
      bool answer = true;

      if (node is MetadataBasePropertyTreeNode)
      {
        if (node is MetadataCollectionPropertyTreeNode)
        {
          MetadataCollectionPropertyTreeNode nodeEx = (MetadataCollectionPropertyTreeNode)node;

          // Missing required value
          if (nodeEx.IsOverflow && nodeEx.Conditionality == PropertyTreeNodeConditionality.Required)
          {
            answer = false;
          }
        }
        else if (node is MetadataPropertyTreeNode)
        {
          MetadataPropertyTreeNode nodeEx = (MetadataPropertyTreeNode)node;
          XmlElement element = nodeEx.EditElement;

          if (element != null)
          {
            // This node is a non-container node, do validation
            if (node.NodeType == PropertyTreeNodeType.Leaf && string.Compare(element.Name, nodeEx.RootEditElement.Name, true) != 0)
            {
              StringBuilder buffer = new StringBuilder();
              if (!_xmlService.CheckValidity(element, buffer))
              {
                answer = false;
              }
            }
          }
          else
          {
            // Missing required leaf
            if (node.NodeType == PropertyTreeNodeType.Leaf && node.Conditionality == PropertyTreeNodeConditionality.Required)
            {
              answer = false;
            }
          }
        }
      }

      // recursively validates all subnodes
      foreach (PropertyTreeNode subnode in node.Nodes)
      {
        if (!ValidatePropertyTreeNode(subnode))
        {
          answer = false;
        }
      }

      return answer;
    }

    /// <summary>
    /// Recursively walk over the property tree and element tree,
    /// update error message if having errors
    /// </summary>
    /// <param name="node">the root node</param>
    /// <returns>valid or not</returns>
    private bool AuditPropertyTreeNode(PropertyTreeNode node)
    {
      // Valid is reset first so errors from an earlier audit are cleared. A parent is marked
      // invalid whenever any descendant fails, so the root's result decides the tab's state.
      node.Valid = true;

      if (node is MetadataBasePropertyTreeNode)
      {
        if (node is MetadataCollectionPropertyTreeNode)
        {
          MetadataCollectionPropertyTreeNode nodeEx = (MetadataCollectionPropertyTreeNode)node;

          // Missing required value
          if (nodeEx.IsOverflow && nodeEx.Conditionality == PropertyTreeNodeConditionality.Required)
          {
            nodeEx.Valid = false;
            XmlSchemaParticle particle = nodeEx.Particle;
            // The message joins the display name, a resource string, the particle's MinOccurs and
            // a closing period.
            nodeEx.ErrorMessage = nodeEx.DisplayName + ResourceMgr.Instance.GetString("MetadataEditor_MissingRequired") + particle.MinOccurs + ".";
          }
        }
        else if (node is MetadataPropertyTreeNode)
        {
          MetadataPropertyTreeNode nodeEx = (MetadataPropertyTreeNode)node;
          XmlElement element = nodeEx.EditElement;

          if (element != null)
          {
            // This node is a non-container node, do validation
            if (node.NodeType == PropertyTreeNodeType.Leaf && string.Compare(element.Name, nodeEx.RootEditElement.Name, true) != 0)
            {
              StringBuilder buffer = new StringBuilder();
              if (!_xmlService.CheckValidity(element, buffer))
              {
                nodeEx.Valid = false;
                // The text that CheckValidity wrote becomes the node's error message.
                nodeEx.ErrorMessage = buffer.ToString();
              }
            }
          }
          else
          {
            // Missing required leaf
            if (node.NodeType == PropertyTreeNodeType.Leaf && node.Conditionality == PropertyTreeNodeConditionality.Required)
            {
              nodeEx.Valid = false;
              nodeEx.ErrorMessage = nodeEx.DisplayName + ResourceMgr.Instance.GetString("MetadataEditor_Missing");
            }
          }
        }
      }

      // recursively validates all subnodes
      foreach (PropertyTreeNode subnode in node.Nodes)
      {
        if (!AuditPropertyTreeNode(subnode))
        {
          node.Valid = false;
        }
      }

      return node.Valid;
    }

    /// <summary>
    /// Loading a template replaces Metadata through its setter, which resets the tabs, and enables
    /// Apply. On a parsing or missing-file error a warning is shown and the current document stays
    /// as it was.
    /// </summary>
    private void _tscbTemplate_SelectedIndexChanged(object sender, EventArgs e)
    {
      EndAllEditing();
      this.Cursor = Cursors.WaitCursor;

      MetadataTemplate template = (MetadataTemplate)_tscbTemplate.SelectedItem;
      // The "none" item has an empty path, so choosing it keeps the current document.
      if (!string.IsNullOrEmpty(template.Path))
      {
        try
        {
          this.Metadata = _metadataService.CreateMetadataFromTemplate(template.Path, this.Variables);
          _btnApply.Enabled = true;
        }
        catch (MetadataParsingException ex)
        {
          MessageBox.Show(ex.Message, ResourceMgr.Instance.GetString("Title_Warning"),
            MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        catch (System.IO.FileNotFoundException ex)
        {
          MessageBox.Show(ex.Message, ResourceMgr.Instance.GetString("Title_Warning"),
            MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
      }

      this.Cursor = Cursors.Default;
    }

    /// <summary>
    /// Creates the profile's template set if it has none yet, then suggests a name that is not
    /// already in the set.
    /// </summary>
    private void _tsbMakeTemplate_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      if (_metadataService.CurrentProfile.MetadataTemplateSet == null)
      {
        _metadataService.CurrentProfile.MetadataTemplateSet = new MetadataTemplateSet();
      }
      MetadataTemplateCreateDialog dlg = new MetadataTemplateCreateDialog(_metadataService.CurrentProfile.MetadataTemplateSet.MetadataTemplate);
      string templateName = _defaultTemplateName;
      int suffix = 1;
      // Appends a growing number until the name is free. For example, with base "T" when "T" and
      // "T1" exist: "T" is taken, so try "T1" (suffix becomes 2); "T1" is taken, so try "T2"; "T2"
      // is free and becomes the suggestion.
      while (_metadataService.CurrentProfile.MetadataTemplateSet.Exists(templateName))
      {
        templateName = _defaultTemplateName + suffix;
        suffix++;
      }
      dlg.TemplateName = templateName;
      if (dlg.ShowDialog() == DialogResult.OK)
      {
        MetadataTemplate template;

        // For an existing name, CreateMetadataTemplate is called but no combo item is added, since
        // one is already listed. A new name is appended to the combo and the drop-down width is
        // recomputed.
        if (_metadataService.CurrentProfile.MetadataTemplateSet.Exists(dlg.TemplateName))
        {
          try
          {
            _metadataService.CreateMetadataTemplate(dlg.TemplateName, this.Metadata);
          }
          catch (System.IO.FileNotFoundException ex)
          {
              MessageBox.Show(ex.Message, ResourceMgr.Instance.GetString("Title_Warning"), 
                MessageBoxButtons.OK, MessageBoxIcon.Warning);
          }
        }
        else
        {
          try
          {
            template = _metadataService.CreateMetadataTemplate(dlg.TemplateName, this.Metadata);

            _tscbTemplate.Items.Add(template);
            UpdateTemplateComboboxWidth();
          }
          catch (System.IO.FileNotFoundException ex)
          {
              MessageBox.Show(ex.Message, ResourceMgr.Instance.GetString("Title_Warning"), 
                MessageBoxButtons.OK, MessageBoxIcon.Warning);
          }
        }
      }
    }
    /// <summary>
    /// The file filter depends on the Standard string. Any exception while deserializing shows the
    /// same warning and returns, leaving Metadata unchanged. The stream is closed before the
    /// variables are applied and the imported document replaces the current one.
    /// </summary>
    private void _tsbImport_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      OpenFileDialog dlg = new OpenFileDialog();

      if (_metadataService.Standard == "FGDC")
      {
        dlg.Filter = ResourceMgr.Instance.GetString("MetadataEditor_ImportValuesFilter");
      }
      else if (_metadataService.Standard == "ISO")
      {
        dlg.Filter = ResourceMgr.Instance.GetString("MetadataEditor_ImportValuesFilterISO");
      }
      else
      {
        dlg.Filter = ResourceMgr.Instance.GetString("MetadataEditor_ImportValuesFilterOther");
      }

      if (dlg.ShowDialog() == DialogResult.OK)
      {
        Metadata metadata = null;
        using (System.IO.Stream stream = dlg.OpenFile())
        {
          try
          {
            metadata = _metadataService.DeserializerMetadata(stream);
          }
          catch (MetadataParsingException)
          {
            MessageBox.Show(
                string.Format(ResourceMgr.Instance.GetString("ImportValues_InvalidMetadataFormat"),
                    this.MetadataService.Standard),
                ResourceMgr.Instance.GetString("Title_Warning"),
                MessageBoxButtons.OK,
                MessageBoxIcon.Warning);
            return;
          }
          catch (Exception)
          {
            MessageBox.Show(
                string.Format(ResourceMgr.Instance.GetString("ImportValues_InvalidMetadataFormat"),
                    this.MetadataService.Standard),
                ResourceMgr.Instance.GetString("Title_Warning"),
                MessageBoxButtons.OK,
                MessageBoxIcon.Warning);
            return;
          }
        }

        _metadataService.ApplyMetadataVariables(metadata, this.Variables, false);
        this.Metadata = metadata;
        _btnApply.Enabled = true;
      }
    }

    /// <summary>
    /// Asks for confirmation only when Apply is enabled, meaning there are pending changes, and the
    /// default button is No. Yes hides the form without raising EditCommitted; No leaves it open.
    /// </summary>
    private void _btnHide_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      if (_btnApply.Enabled)
      {
        DialogResult result = MessageBox.Show(
          ResourceMgr.Instance.GetString("MetadataEditorNoSaveMsg"),
          ResourceMgr.Instance.GetString("MetadataEditorNoSaveMsgTitle"),
          MessageBoxButtons.YesNo,
          MessageBoxIcon.Question,
          MessageBoxDefaultButton.Button2);

        switch (result)
        {
          case DialogResult.No:
            break;
          case DialogResult.Yes:
            this.Hide();
            return;
        }
      }
      else
      {
        this.Hide();
      }
    }

    /// <summary>
    /// Without variables, UpdateAuto subscribers receive the current document; otherwise the
    /// variables are applied to it here. Either way the root node is then rebound to
    /// Metadata.Content and the tabs are reset through UpdateUI, as the Metadata setter does.
    /// </summary>
    private void _tsbUpdateAuto_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      this.Cursor = Cursors.WaitCursor;
      if (this._variables == null)
      {
        if (this.UpdateAuto != null)
        {
          UpdateAuto(this, new MetadataEditEventArgs(this.Metadata));
        }
      }
      else
      {
        this.MetadataService.ApplyMetadataVariables(this.Metadata, this._variables, false);
      }

      RootNode.RootEditElement = this.Metadata.Content;
      RootNode.EditElement = this.Metadata.Content;
      UpdateUI();
      this.Cursor = Cursors.Default;
    }

    /// <summary>
    /// The button is CheckOnClick, so Checked already shows the new state when Click runs. All tabs
    /// are built first so every tree is visited, turning highlight on or off for all of them.
    /// </summary>
    private void _tsbHighlight_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      this.UpdateTabStripContent();

      PropertyTreeNodeVisitHandler handler = new PropertyTreeNodeVisitHandler(this.HighlighAutoFieldsVisitor);
      for (int i = 0; i < _treeViewList.Length; ++i)
      {
        PropertyTreeNode.Visit(_treeViewList[i].RootNode, handler);
      }
    }

    private void HighlighAutoFieldsVisitor(PropertyTreeNode node)
    {
      MetadataPropertyTreeNode metaNode = node as MetadataPropertyTreeNode;
      if (metaNode != null
          && node.NodeType == PropertyTreeNodeType.Leaf
          && this.Handler.IsAutoGeneratedField(metaNode))
      {
        node.IsHighlight = this._tsbHighlight.Checked;
      }
    }

    /// <summary>
    /// Visitor used by UpdateTabStripPageContent to clear stale audit results.
    /// </summary>
    private void NodeReinitializeVisitor(PropertyTreeNode node)
    {
      node.Valid = true;
    }


    /// <summary>
    /// Commits through the Apply handler, passing the OK button as the sender, then hides the form.
    /// </summary>
    private void _btnOk_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      _btnApply_Click(sender, e);
      this.Hide();
    }

    /// <summary>
    /// Apply is disabled first, marking that no changes are pending, and EditCommitted receives the
    /// caller's sender together with the current document.
    /// </summary>
    private void _btnApply_Click(object sender, EventArgs e)
    {
      EndAllEditing();
      _btnApply.Enabled = false;

      if (this.EditCommitted != null)
      {
        this.EditCommitted(sender, new MetadataEditEventArgs(this.Metadata));
      }
    }


    /// <summary>
    /// Only the FGDC and ISO standards have help topics; for any other standard the button does
    /// nothing.
    /// </summary>
    private void _btnHelp_Click(object sender, EventArgs e)
    {
      if (_metadataService.Standard == "FGDC")
      {
        _metadataService.HelpHandler("metadata_editor_dialog_box");
      }
      if (_metadataService.Standard == "ISO")
      {
        _metadataService.HelpHandler("iso_metadata_editor_dialog_box");
      }
    }

    /// <summary>
    /// F1 opens the same topics and is always consumed, even when the standard has no topic.
    /// </summary>
    protected override bool ProcessDialogKey(Keys keyData)
    {
        if (keyData == Keys.F1)
        {
            if (_metadataService.Standard == "FGDC")
            {
                _metadataService.HelpHandler("metadata_editor_dialog_box");
            }
            else if (_metadataService.Standard == "ISO")
            {
                _metadataService.HelpHandler("iso_metadata_editor_dialog_box");
            }
            return true;
        }
        return base.ProcessDialogKey(keyData);
    }

    /// <summary>
    /// When shown after initialization, the template combo is rebuilt from the current profile and
    /// tab error states are cleared. When the set is null, the combo holds only the "none" item and
    /// no selection is made. Hiding drops the variables. In both cases Apply is disabled.
    /// </summary>
    private void MetadataEditor_VisibleChanged(object sender, EventArgs e)
    {
      if (this.Visible && _isEditorInitializaed)
      {
        _tscbTemplate.Items.Clear();
        MetadataTemplate item1 = new MetadataTemplate();
        item1.Name = ResourceMgr.Instance.GetString("MetadataEditorTemplateItemNone");
        item1.Path = string.Empty;
        _tscbTemplate.Items.Add(item1);

        if (_metadataService.CurrentProfile.MetadataTemplateSet != null)
        {
          _tscbTemplate.Items.AddRange(_metadataService.CurrentProfile.MetadataTemplateSet.MetadataTemplate.ToArray());
          _tscbTemplate.SelectedIndex = 0;
        }

        UpdateTemplateComboboxWidth();

        foreach (TabStripPage page in _metadataTabStrip.TabPages)
        {
          page.State = TabStripPageState.Normal;
        }
      }
      else if (!this.Visible)
      {
        _variables = null;
      }

      _btnApply.Enabled = false;
    }

    /// <summary>
    /// Builds the tab's view on first use. On the first visit since the last UpdateUI, it also
    /// resets every node's Valid flag in that tab to true.
    /// </summary>
    private void UpdateTabStripPageContent(int ndx)
    {
      if (!_treeViewInitialized[ndx])
      {
        this.InitializeTab(ndx);
        _treeViewInitialized[ndx] = true;
      }

      if (!_initializedFlag[ndx])
      {
        PropertyTreeNodeVisitHandler handler = new PropertyTreeNodeVisitHandler(this.NodeReinitializeVisitor);
        PropertyTreeNode.Visit(_treeViewList[ndx].RootNode, handler);
        _initializedFlag[ndx] = true;
      }
    }

    /// <summary>
    /// Builds and resets every tab, so each _treeViewList entry is non-null afterwards.
    /// </summary>
    private void UpdateTabStripContent()
    {
      int nTabControls = _treeViewList.Length;
      for (int i = 0; i < nTabControls; ++i)
      {
        this.UpdateTabStripPageContent(i);
      }
    }

    /// <summary>
    /// Commits the cell being edited in each built view. It tolerates a null list before
    /// InitializeUI and tabs that are not built yet.
    /// </summary>
    private void EndAllEditing()
    {
      if (_treeViewList != null)
      {
        for (int i = 0; i < _treeViewList.Length; ++i)
        {
          if (_treeViewList[i] != null)
          {
            _treeViewList[i].DataGridView.EndEdit();
          }
        }
      }
    }

    /// <summary>
    /// The drop-down width becomes the larger of the combo's own width and its widest template name
    /// measured in the combo's font. For example, a combo 120 wide with names measuring 90 and 160
    /// gets a drop-down 160 wide.
    /// </summary>
    private void UpdateTemplateComboboxWidth()
    {
      _tscbTemplate.DropDownWidth = _tscbTemplate.Width;
      foreach (MetadataTemplate t in _tscbTemplate.Items)
      {
        Size sz = TextRenderer.MeasureText(t.Name, _tscbTemplate.Font);
        _tscbTemplate.DropDownWidth = (_tscbTemplate.DropDownWidth > sz.Width) ? _tscbTemplate.DropDownWidth : sz.Width;
      }
    }

    /// <summary>
    /// Closing is always cancelled and routed through the Hide handler, so the form is hidden
    /// rather than disposed and can be shown again.
    /// </summary>
    private void MetadataEditor_FormClosing(object sender, FormClosingEventArgs e)
    {
      e.Cancel = true;
      this._btnHide_Click(this._btnHide, new EventArgs());
    }
    #endregion

    #region Windows Form Designer generated code

    /// <summary>
    /// Disposes the designer's component container before the base form.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Designer layout: the toolbar holds the template combo and the action buttons, and the main
    /// panel spans six columns above OK, Hide, Apply and Help on the table's third row. Click,
    /// selection, visibility and closing events are wired here.
    /// </summary>
    private void InitializeComponent()
    {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(MetadataEditor));
      this._metadataEditorToolStrip = new ToolStrip();
      this._toolStripLabel1 = new ToolStripLabel();
      this._tscbTemplate = new ToolStripComboBox();
      this._tslBlank = new ToolStripLabel();
      this._toolStripSeparator1 = new ToolStripSeparator();
      this._tsbUpdateAuto = new ToolStripButton();
      this._tsbAudit = new ToolStripButton();
      this._tsbImport = new ToolStripButton();
      this._tsbMakeTemplate = new ToolStripButton();
      this._tsbHighlight = new ToolStripButton();
      this._toolStripSeparator2 = new ToolStripSeparator();
      this._tsbExpandAll = new ToolStripButton();
      this._tsbCollapseAll = new ToolStripButton();
      this._btnOk = new Button();
      this._btnApply = new Button();
      this._btnHelp = new Button();
      this._btnHide = new Button();
      this._labSeparator = new Label();
      this._mainPanel = new Panel();
      this._metadataTabStrip = new TabStrip();
      this._tlpMain = new TableLayoutPanel();
      this._metadataEditorToolStrip.SuspendLayout();
      this._mainPanel.SuspendLayout();
      this._tlpMain.SuspendLayout();
      this.SuspendLayout();
      //
      // _metadataEditorToolStrip
      //
      this._metadataEditorToolStrip.GripStyle = ToolStripGripStyle.Hidden;
      this._metadataEditorToolStrip.Items.AddRange(new ToolStripItem[] {
        this._toolStripLabel1,
        this._tscbTemplate,
        this._tslBlank,
        this._toolStripSeparator1,
        this._tsbUpdateAuto,
        this._tsbAudit,
        this._tsbImport,
        this._tsbMakeTemplate,
        this._tsbHighlight,
        this._toolStripSeparator2,
        this._tsbExpandAll,
        this._tsbCollapseAll});
      resources.ApplyResources(this._metadataEditorToolStrip, "_metadataEditorToolStrip");
      this._metadataEditorToolStrip.Name = "_metadataEditorToolStrip";
      this._metadataEditorToolStrip.RenderMode = ToolStripRenderMode.Professional;
      //
      // _toolStripLabel1
      //
      this._toolStripLabel1.Name = "_toolStripLabel1";
      resources.ApplyResources(this._toolStripLabel1, "_toolStripLabel1");
      //
      // _tscbTemplate
      //
      this._tscbTemplate.DropDownStyle = ComboBoxStyle.DropDownList;
      this._tscbTemplate.Name = "_tscbTemplate";
      resources.ApplyResources(this._tscbTemplate, "_tscbTemplate");
      this._tscbTemplate.SelectedIndexChanged += new EventHandler(this._tscbTemplate_SelectedIndexChanged);
      //
      // _tslBlank
      //
      resources.ApplyResources(this._tslBlank, "_tslBlank");
      this._tslBlank.Name = "_tslBlank";
      //
      // _toolStripSeparator1
      //
      this._toolStripSeparator1.Name = "_toolStripSeparator1";
      resources.ApplyResources(this._toolStripSeparator1, "_toolStripSeparator1");
      //
      // _tsbUpdateAuto
      //
      this._tsbUpdateAuto.DisplayStyle = ToolStripItemDisplayStyle.Image;
      resources.ApplyResources(this._tsbUpdateAuto, "_tsbUpdateAuto");
      this._tsbUpdateAuto.Name = "_tsbUpdateAuto";
      this._tsbUpdateAuto.Click += new EventHandler(this._tsbUpdateAuto_Click);
      //
      // _tsbAudit
      //
      this._tsbAudit.DisplayStyle = ToolStripItemDisplayStyle.Image;
      resources.ApplyResources(this._tsbAudit, "_tsbAudit");
      this._tsbAudit.Name = "_tsbAudit";
      this._tsbAudit.Click += new EventHandler(this._tsbAudit_Click);
      //
      // _tsbImport
      //
      this._tsbImport.DisplayStyle = ToolStripItemDisplayStyle.Image;
      resources.ApplyResources(this._tsbImport, "_tsbImport");
      this._tsbImport.Name = "_tsbImport";
      this._tsbImport.Click += new EventHandler(this._tsbImport_Click);
      //
      // _tsbMakeTemplate
      //
      this._tsbMakeTemplate.DisplayStyle = ToolStripItemDisplayStyle.Image;
      resources.ApplyResources(this._tsbMakeTemplate, "_tsbMakeTemplate");
      this._tsbMakeTemplate.Name = "_tsbMakeTemplate";
      this._tsbMakeTemplate.Click += new EventHandler(this._tsbMakeTemplate_Click);
      //
      // _tsbHighlight
      //
      this._tsbHighlight.CheckOnClick = true;
      this._tsbHighlight.DisplayStyle = ToolStripItemDisplayStyle.Image;
      resources.ApplyResources(this._tsbHighlight, "_tsbHighlight");
      this._tsbHighlight.Name = "_tsbHighlight";
      this._tsbHighlight.Click += new EventHandler(this._tsbHighlight_Click);
      //
      // _toolStripSeparator2
      //
      this._toolStripSeparator2.Name = "_toolStripSeparator2";
      resources.ApplyResources(this._toolStripSeparator2, "_toolStripSeparator2");
      //
      // _tsbExpandAll
      //
      this._tsbExpandAll.DisplayStyle = ToolStripItemDisplayStyle.Image;
      resources.ApplyResources(this._tsbExpandAll, "_tsbExpandAll");
      this._tsbExpandAll.Name = "_tsbExpandAll";
      this._tsbExpandAll.Click += new EventHandler(this._tsbExpandAll_Click);
      //
      // _tsbCollapseAll
      //
      this._tsbCollapseAll.DisplayStyle = ToolStripItemDisplayStyle.Image;
      resources.ApplyResources(this._tsbCollapseAll, "_tsbCollapseAll");
      this._tsbCollapseAll.Name = "_tsbCollapseAll";
      this._tsbCollapseAll.Click += new EventHandler(this._tsbCollapseAll_Click);
      //
      // _btnOk
      //
      resources.ApplyResources(this._btnOk, "_btnOk");
      this._btnOk.Name = "_btnOk";
      this._btnOk.UseVisualStyleBackColor = true;
      this._btnOk.Click += new EventHandler(this._btnOk_Click);
      //
      // _btnApply
      //
      resources.ApplyResources(this._btnApply, "_btnApply");
      this._btnApply.Name = "_btnApply";
      this._btnApply.UseVisualStyleBackColor = true;
      this._btnApply.Click += new EventHandler(this._btnApply_Click);
      //
      // _btnHelp
      //
      resources.ApplyResources(this._btnHelp, "_btnHelp");
      this._btnHelp.Name = "_btnHelp";
      this._btnHelp.UseVisualStyleBackColor = true;
      this._btnHelp.Click += new EventHandler(this._btnHelp_Click);
      //
      // _btnHide
      //
      resources.ApplyResources(this._btnHide, "_btnHide");
      this._btnHide.Name = "_btnHide";
      this._btnHide.UseVisualStyleBackColor = true;
      this._btnHide.Click += new EventHandler(this._btnHide_Click);
      //
      // _labSeparator
      //
      this._labSeparator.BackColor = SystemColors.ControlDark;
      resources.ApplyResources(this._labSeparator, "_labSeparator");
      this._labSeparator.Name = "_labSeparator";
      //
      // _mainPanel
      //
      this._tlpMain.SetColumnSpan(this._mainPanel, 6);
      this._mainPanel.Controls.Add(this._metadataTabStrip);
      resources.ApplyResources(this._mainPanel, "_mainPanel");
      this._mainPanel.Name = "_mainPanel";
      //
      // _metadataTabStrip
      //
      this._metadataTabStrip.Alignment = TabAlignment.Left;
      this._metadataTabStrip.BackColor = SystemColors.Control;
      resources.ApplyResources(this._metadataTabStrip, "_metadataTabStrip");
      this._metadataTabStrip.Name = "_metadataTabStrip";
      this._metadataTabStrip.SelectedIndex = 0;
      this._metadataTabStrip.TabHeight = 20;
      this._metadataTabStrip.SelectedIndexChanged += new EventHandler(this._metadataTabStrip_SelectedIndexChanged);
      //
      // _tlpMain
      //
      resources.ApplyResources(this._tlpMain, "_tlpMain");
      this._tlpMain.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
      this._tlpMain.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
      this._tlpMain.Controls.Add(this._btnOk, 1, 2);
      this._tlpMain.Controls.Add(this._mainPanel, 0, 0);
      this._tlpMain.Controls.Add(this._btnHelp, 4, 2);
      this._tlpMain.Controls.Add(this._btnHide, 2, 2);
      this._tlpMain.Controls.Add(this._btnApply, 3, 2);
      this._tlpMain.Name = "_tlpMain";
      //
      // MetadataEditor
      //
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = AutoScaleMode.Font;
      this.Controls.Add(this._tlpMain);
      this.Controls.Add(this._labSeparator);
      this.Controls.Add(this._metadataEditorToolStrip);
      this.DoubleBuffered = true;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "MetadataEditor";
      this.ShowInTaskbar = false;
      this.VisibleChanged += new EventHandler(this.MetadataEditor_VisibleChanged);
      this.FormClosing += new FormClosingEventHandler(this.MetadataEditor_FormClosing);
      this._metadataEditorToolStrip.ResumeLayout(false);
      this._metadataEditorToolStrip.PerformLayout();
      this._mainPanel.ResumeLayout(false);
      this._tlpMain.ResumeLayout(false);
      this._tlpMain.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion
  }
}
